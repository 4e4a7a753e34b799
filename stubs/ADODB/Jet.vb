' Stand-in for ADOX.Catalog and JRO.JetEngine, which create and compact Access databases: no
' Access/Jet engine runs here, so both fail as they do on a machine without one.
Namespace ADOX
    Public Class Catalog
        Public Function Create(ByVal ConnectString As String) As Object
            Throw New Runtime.InteropServices.COMException("No Access/Jet engine is available to create: " & ConnectString)
        End Function
    End Class
End Namespace

Namespace JRO
    Public Class JetEngine
        Public Sub CompactDatabase(ByVal SourceConnection As String, ByVal DestConnection As String)
            Throw New Runtime.InteropServices.COMException("No Access/Jet engine is available to compact: " & SourceConnection)
        End Sub
    End Class
End Namespace
