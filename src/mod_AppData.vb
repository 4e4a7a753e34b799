Namespace ArticleMarketingRobot
''' <summary>
''' The program's shared state, read and set by the screens and helper modules as appData.
''' </summary>
Module mod_AppData
    Public appData As New cls_AppData
End Module

Public Class cls_AppData
    ''' <summary>Writing-service credentials, sent in every API request.</summary>
    Public sIWriterUsername As String = ""
    Public sIWriterAPIKey As String = ""
    ''' <summary>Unlock code handed to every Chilkat.Http before use.</summary>
    Public unlockChilkatHTTP As String = ""
End Class
End Namespace
