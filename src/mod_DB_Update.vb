Namespace ArticleMarketingRobot
Module mod_DB_Update


    Public Sub do_DB_Update()

		' SignupUpdateDB is started on a new thread only when bDBUpdateInProgress is false, so the
		' caller returns at once.
		If Not CBool(appData.bDBUpdateInProgress) Then
			Dim t As Threading.Thread
			t = New Threading.Thread(AddressOf SignupUpdateDB)
			t.Start()
		End If


	End Sub

End Module
End Namespace
