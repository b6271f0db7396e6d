Namespace My
	Partial Friend Class MyApplication
		Protected Overrides Sub OnCreateMainForm()
			Me.MainForm = Global.SendToPCServer.MainForm
		End Sub
	End Class
End Namespace
