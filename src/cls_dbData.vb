Imports System.Data.SQLite

Namespace ArticleMarketingRobot
''' <summary>
''' Saves one row of named values. NewStruct takes the table and the row filter from a select;
''' AddParam gives each column's value; DoDB writes them, with the values as SQL parameters.
''' </summary>
Public Class cls_dbData
    ''' <summary>Always add a new row, even when the select finds one.</summary>
    Public bInsert As Boolean
    Private sTable As String = ""
    Private sWhere As String = ""
    Private sDBLoc As String = ""
    Private ReadOnly oParams As New List(Of KeyValuePair(Of String, Object))

    ''' <summary>Takes the table after " from " and the filter after " where " from sSQL.</summary>
    Public Sub NewStruct(ByVal sSQL As String, ByVal sDBLoc As String)
        Dim m = System.Text.RegularExpressions.Regex.Match(sSQL, "\sfrom\s+(\S+)(?:\s+where\s+(.*))?$", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
        sTable = m.Groups(1).Value
        sWhere = m.Groups(2).Value
        Me.sDBLoc = sDBLoc
        oParams.Clear()
    End Sub

    Public Sub AddParam(ByVal sName As String, ByVal oValue As Object)
        oParams.Add(New KeyValuePair(Of String, Object)(sName, oValue))
    End Sub

    ''' <summary>
    ''' Sends the values as one row of the hosted table sTable (the hosted database's insert call)
    ''' and returns the server's reply.
    ''' </summary>
    Public Function DoDB(ByVal sTable As String, ByVal bHosted As Boolean) As String
        Me.sTable = sTable
        Return DoDB(bHosted, True)
    End Function

    ''' <summary>
    ''' Writes the values: to the hosted database when bHosted, else into the local SQLite file,
    ''' updating the rows that the filter finds, or adding one when none is found and
    ''' bInsertIfMissing (or bInsert) is set. Returns "success", or the hosted server's reply.
    ''' </summary>
    Public Function DoDB(ByVal bHosted As Boolean, ByVal bInsertIfMissing As Boolean) As String
        If bHosted Then
            Dim sData As New Text.StringBuilder("amr_row")
            sData.Append("amr_field=dbid" & "amr_value=" & appData.sDBID)
            For Each p In oParams
                sData.Append("amr_field=" & p.Key & "amr_value=" & MoveFormat(CStr(p.Value)))
            Next
            Dim req As New Chilkat.HttpRequest
            Dim http As New Chilkat.Http
            http.UnlockComponent(appData.unlockChilkatHTTP)
            req.AddParam("itemcount", "1")
            req.AddParam("data", sData.ToString)
            req.AddParam("cb", appData.sSerial)
            req.AddParam("func", "insert")
            req.AddParam("table", "_" & sTable)
            Return New cls_Nav().ChilkatSubmitRS("https://" & appData.sURL & "/db/insert.php", req, http)
        End If

        Using conn As New SQLiteConnection("Data Source=" & If(sDBLoc = "", appData.dbLoc, sDBLoc) & ";")
            conn.Open()
            Dim cmd = conn.CreateCommand()
            Dim bUpdate As Boolean = False
            If Not bInsert AndAlso sWhere <> "" Then
                cmd.CommandText = "select count(*) from " & sTable & " where " & sWhere
                bUpdate = CLng(cmd.ExecuteScalar()) > 0
            End If
            If Not bUpdate AndAlso Not bInsertIfMissing AndAlso Not bInsert Then Return "success"
            Dim sCols As New List(Of String)
            For i = 0 To oParams.Count - 1
                cmd.Parameters.AddWithValue("@p" & i, oParams(i).Value)
                sCols.Add(If(bUpdate, "`" & oParams(i).Key & "` = @p" & i, "`" & oParams(i).Key & "`"))
            Next
            If bUpdate Then
                cmd.CommandText = "update " & sTable & " set " & String.Join(", ", sCols) & " where " & sWhere
            Else
                cmd.CommandText = "insert into " & sTable & " (" & String.Join(", ", sCols) & ") values (" & _
                    String.Join(", ", Enumerable.Range(0, oParams.Count).Select(Function(i) "@p" & i)) & ")"
            End If
            cmd.ExecuteNonQuery()
        End Using
        Return "success"
    End Function

End Class
End Namespace
