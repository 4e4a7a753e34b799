' Stand-in for Chilkat.MailMan, Chilkat.Email and Chilkat.MailPercentDoneEventArgs: the program
' only declares them and handles the progress event, so they carry just those members.
Namespace Chilkat

    Public Class MailPercentDoneEventArgs
        Inherits EventArgs
        Public Property PercentDone As Integer
        Public Property Abort As Boolean
    End Class

    Public Class MailMan
        Public Event OnReadPercentDone(ByVal sender As Object, ByVal args As MailPercentDoneEventArgs)
    End Class

    Public Class Email
    End Class

End Namespace
