' Stand-in for ADODB's Recordset, Fields and Field: the members the program calls. A recordset is
' read from, and saved to, the ADO XML persistence format (s:Schema with one AttributeType per
' field, rows as z:row attributes) that the program writes itself for its SQLite queries.
Imports System.Globalization
Imports System.Xml

Namespace ADODB

    Public Class Recordset
        Friend Const NsS As String = "uuid:BDC6E3F0-6DA3-11d1-A2A3-00AA00C14882"
        Friend Const NsDt As String = "uuid:C2F41010-65B3-11d1-A29F-00AA00C14882"
        Friend Const NsRs As String = "urn:schemas-microsoft-com:rowset"
        Friend Const NsZ As String = "#RowsetSchema"

        Friend ReadOnly Names As New List(Of String)
        Friend ReadOnly Types As New List(Of String)
        Friend ReadOnly Rows As New List(Of Object())
        Friend Position As Integer

        Public Property ActiveConnection As Object
        ''' <summary>
        ''' CursorType and LockType are stored but never read: any recordset here can move, add rows
        ''' and take new values, whereas ADO refuses edits under adLockReadOnly.
        ''' </summary>
        Public Property CursorType As CursorTypeEnum
        Public Property LockType As LockTypeEnum
        Public ReadOnly Property State As Integer
        Public ReadOnly Property Fields As New Fields(Me)

        ''' <summary>
        ''' Opens a persisted recordset from the file Source. SQL on a connection would need the
        ''' Access/Jet engine, which does not run here.
        ''' </summary>
        Public Sub Open(Optional ByVal Source As Object = Nothing, Optional ByVal ActiveConnection As Object = Nothing,
                        Optional ByVal CursorType As CursorTypeEnum = CursorTypeEnum.adOpenForwardOnly,
                        Optional ByVal LockType As LockTypeEnum = LockTypeEnum.adLockReadOnly, Optional ByVal Options As Integer = -1)
            If Not IO.File.Exists(CStr(Source)) Then Throw New Runtime.InteropServices.COMException("No engine here runs: " & CStr(Source))
            Dim doc As New XmlDocument
            doc.Load(CStr(Source))
            Dim ns As New XmlNamespaceManager(doc.NameTable)
            ns.AddNamespace("s", NsS) : ns.AddNamespace("dt", NsDt) : ns.AddNamespace("rs", NsRs) : ns.AddNamespace("z", NsZ)
            Names.Clear() : Types.Clear() : Rows.Clear()
            For Each a As XmlElement In doc.SelectNodes("//s:Schema/s:ElementType/s:AttributeType", ns)
                Names.Add(a.GetAttribute("name"))
                Dim dtype = TryCast(a.SelectSingleNode("s:datatype", ns), XmlElement)
                Types.Add(If(dtype Is Nothing, "string", dtype.GetAttribute("type", NsDt)))
            Next
            For Each r As XmlElement In doc.SelectNodes("//rs:data/z:row", ns)
                Dim row(Names.Count - 1) As Object
                For i = 0 To Names.Count - 1
                    row(i) = If(r.HasAttribute(Names(i)), ToValue(r.GetAttribute(Names(i)), Types(i)), DBNull.Value)
                Next
                Rows.Add(row)
            Next
            Position = 0
            _State = 1
        End Sub

        Private Shared Function ToValue(ByVal text As String, ByVal type As String) As Object
            If type = "string" Then Return text
            If text = "" Then Return DBNull.Value
            Select Case type
                Case "int"
                    Dim i As Integer
                    If Integer.TryParse(text, NumberStyles.Any, CultureInfo.InvariantCulture, i) Then Return i
                Case "float"
                    Dim d As Double
                    If Double.TryParse(text, NumberStyles.Any, CultureInfo.InvariantCulture, d) Then Return d
                Case "boolean"
                    Return text = "1" OrElse text = "-1" OrElse text.ToLowerInvariant() = "true"
                Case "dateTime"
                    Dim t As Date
                    If Date.TryParse(text, CultureInfo.InvariantCulture, DateTimeStyles.None, t) Then Return t
            End Select
            Return text
        End Function

        Public ReadOnly Property EOF As Boolean
            Get
                Return Position >= Rows.Count
            End Get
        End Property

        Public ReadOnly Property RecordCount As Integer
            Get
                Return Rows.Count
            End Get
        End Property

        Public Sub MoveNext()
            ' There is no check at the end: past EOF this just keeps counting, while ADO raises an
            ' error when MoveNext is called with EOF already true.
            Position += 1
        End Sub

        ''' <summary>Adds an empty row and makes it current.</summary>
        Public Sub AddNew()
            Dim row(Names.Count - 1) As Object
            For i = 0 To row.Length - 1 : row(i) = DBNull.Value : Next
            Rows.Add(row)
            Position = Rows.Count - 1
        End Sub

        ''' <summary>Field values are kept as they are set, so there is nothing more to write.</summary>
        Public Sub Update()
        End Sub

        Public Sub Close()
            ' Only State changes; the rows and Position stay, so fields can still be read after
            ' Close, which ADO rejects on a closed recordset.
            _State = 0
        End Sub

        ''' <summary>Writes the recordset in the ADO XML persistence format.</summary>
        Public Sub Save(ByVal Destination As String, Optional ByVal PersistFormat As PersistFormatEnum = PersistFormatEnum.adPersistXML)
            Dim doc As New XmlDocument
            Dim root = doc.AppendChild(doc.CreateElement("xml"))
            Dim schema = root.AppendChild(doc.CreateElement("s", "Schema", NsS))
            DirectCast(schema, XmlElement).SetAttribute("id", "RowsetSchema")
            Dim rowType = DirectCast(schema.AppendChild(doc.CreateElement("s", "ElementType", NsS)), XmlElement)
            rowType.SetAttribute("name", "row")
            rowType.SetAttribute("content", "eltOnly")
            For i = 0 To Names.Count - 1
                Dim a = DirectCast(rowType.AppendChild(doc.CreateElement("s", "AttributeType", NsS)), XmlElement)
                a.SetAttribute("name", Names(i))
                a.SetAttribute("number", NsRs, CStr(i + 1))
                Dim d = DirectCast(a.AppendChild(doc.CreateElement("s", "datatype", NsS)), XmlElement)
                d.SetAttribute("type", NsDt, Types(i))
            Next
            Dim data = root.AppendChild(doc.CreateElement("rs", "data", NsRs))
            For Each row In Rows
                Dim z = DirectCast(data.AppendChild(doc.CreateElement("z", "row", NsZ)), XmlElement)
                For i = 0 To Names.Count - 1
                    If row(i) Is DBNull.Value OrElse row(i) Is Nothing Then Continue For
                    z.SetAttribute(Names(i), If(TypeOf row(i) Is Date, CDate(row(i)).ToString("s"), Convert.ToString(row(i), CultureInfo.InvariantCulture)))
                Next
            Next
            ' This overwrites an existing file, whereas ADO's Save raises an error when
            ' Destination already exists.
            doc.Save(Destination)
        End Sub
    End Class

    Public Class RecordsetClass
        Inherits Recordset
    End Class

    Public Class Fields
        Private ReadOnly owner As Recordset

        Friend Sub New(ByVal owner As Recordset)
            Me.owner = owner
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return owner.Names.Count
            End Get
        End Property

        ''' <summary>A field by position or by name; names match without regard to case, as in ADO.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As Field
            Get
                If TypeOf Index Is String Then
                    Dim i = owner.Names.FindIndex(Function(n) String.Equals(n, CStr(Index), StringComparison.OrdinalIgnoreCase))
                    If i < 0 Then Throw New IndexOutOfRangeException("Item cannot be found in the collection: " & CStr(Index))
                    Return New Field(owner, i)
                End If
                ' There is no range check here, unlike ADO, which rejects a bad position at once;
                ' a wrong index fails only when Name, Type or Value is read.
                Return New Field(owner, CInt(Index))
            End Get
        End Property
    End Class

    Public Class Field
        Private ReadOnly owner As Recordset
        Private ReadOnly index As Integer

        Friend Sub New(ByVal owner As Recordset, ByVal index As Integer)
            Me.owner = owner
            Me.index = index
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return owner.Names(index)
            End Get
        End Property

        Public ReadOnly Property Type As DataTypeEnum
            Get
                Select Case owner.Types(index)
                    Case "int" : Return DataTypeEnum.adInteger
                    Case "float" : Return DataTypeEnum.adDouble
                    Case "boolean" : Return DataTypeEnum.adBoolean
                    Case "dateTime" : Return DataTypeEnum.adDate
                End Select
                Return DataTypeEnum.adVarWChar
            End Get
        End Property

        ''' <summary>The value in the current row.</summary>
        Public Property Value As Object
            Get
                If owner.EOF Then Throw New InvalidOperationException("Either BOF or EOF is True.")
                Return owner.Rows(owner.Position)(index)
            End Get
            Set(ByVal v As Object)
                If owner.EOF Then Throw New InvalidOperationException("Either BOF or EOF is True.")
                owner.Rows(owner.Position)(index) = v
            End Set
        End Property
    End Class

End Namespace
