' Stand-in for ADODB's Connection and Command, and the enums the program names. They reach only
' the Access/Jet engine (Provider=Microsoft.Jet.OLEDB.4.0), which does not run here: opening or
' running anything on one fails as it does on a machine without that engine.
Namespace ADODB

    Public Enum CommandTypeEnum
        adCmdText = 1
    End Enum

    Public Enum CursorTypeEnum
        adOpenForwardOnly = 0
        adOpenKeyset = 1
    End Enum

    Public Enum LockTypeEnum
        adLockReadOnly = 1
        adLockOptimistic = 3
    End Enum

    Public Enum PersistFormatEnum
        adPersistXML = 1
    End Enum

    Public Enum DataTypeEnum
        adInteger = 3
        adDouble = 5
        adDate = 7
        adBoolean = 11
        adVarWChar = 202
    End Enum

    Public Class Connection
        Public Property ConnectionString As String
        Public ReadOnly Property State As Integer

        Public Sub Open()
            Throw New Runtime.InteropServices.COMException("No Access/Jet engine is available for: " & ConnectionString)
        End Sub

        Public Function Execute(ByVal CommandText As String) As Recordset
            Throw New Runtime.InteropServices.COMException("The connection is not open.")
        End Function

        Public Sub Close()
            _State = 0
        End Sub
    End Class

    Public Class ConnectionClass
        Inherits Connection
    End Class

    Public Class Command
        Public Property ActiveConnection As Connection
        Public Property CommandText As String
        Public Property CommandType As CommandTypeEnum

        Public Function Execute() As Recordset
            Return ActiveConnection.Execute(CommandText)
        End Function
    End Class

End Namespace
