Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports Microsoft.Win32
Imports Xunit

' The program's HttpListener is Shared: one MainForm serves the whole run, created as the program creates it,
' with the broadcast pointed at this machine. The README's test command gives the run a HOME and a registry of its
' own, so the form starts as on a first start. No test closes it (End would end the run).
Public Class ProgramFixture
	Public Const UserKey As String = "HKEY_CURRENT_USER\Software\SendToPCServer"
	Public ReadOnly Form As MainForm
	Public ReadOnly StartBroadcast As String
	Public ReadOnly OpenAtStart As Object

	Public Sub New()
		Registry.SetValue(UserKey, "BroadcastAddress", "127.0.0.1")
		Using devices As New UdpClient(New IPEndPoint(IPAddress.Loopback, 9083))
			devices.Client.ReceiveTimeout = 5000
			Form = New MainForm()
			StartBroadcast = Encoding.ASCII.GetString(devices.Receive(Nothing))
		End Using
		OpenAtStart = Registry.GetValue(UserKey, "Open", Nothing)
	End Sub

	' Sends a file as a device does (in a part of another name when part is given); Nothing when no answer comes within the timeout.
	Public Shared Function Send(name As String, content As Byte(), timeout As Integer, Optional part As String = "file") As HttpStatusCode?
		Dim body = Encoding.ASCII.GetBytes("--Boundary" & vbCrLf & "Content-Disposition: form-data; name=""" & part & """; filename=""" & name & """" & vbCrLf &
			"Content-Type: application/octet-stream" & vbCrLf & vbCrLf & Convert.ToBase64String(content) & vbCrLf & "--Boundary--" & vbCrLf)
		Dim request = DirectCast(WebRequest.Create("http://127.0.0.1:9085/" & name), HttpWebRequest)
		request.Method = "POST"
		request.ContentType = "multipart/form-data; boundary=Boundary"
		request.Timeout = timeout
		Try
			Using stream = request.GetRequestStream()
				stream.Write(body, 0, body.Length)
			End Using
			Using response = DirectCast(request.GetResponse(), HttpWebResponse)
				Return response.StatusCode
			End Using
		Catch ex As WebException When ex.Status = WebExceptionStatus.Timeout
			Return Nothing
		Catch ex As WebException When ex.Status = WebExceptionStatus.ProtocolError
			Return DirectCast(ex.Response, HttpWebResponse).StatusCode
		End Try
	End Function
End Class

<CollectionDefinition("Program")>
Public Class ProgramCollection
	Implements ICollectionFixture(Of ProgramFixture)
End Class

<Collection("Program")>
Public Class ProgramTests
	Private ReadOnly program As ProgramFixture

	Public Sub New(program As ProgramFixture)
		Me.program = program
	End Sub

	<Fact>
	Public Sub FirstStartWritesTheDefaults()
		Dim documents = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
		Assert.Equal(documents, Registry.GetValue(ProgramFixture.UserKey, "SaveTo", Nothing))
		Assert.Equal("true", program.OpenAtStart)
	End Sub

	<Fact>
	Public Sub AutoSaveSavesInSaveToAndNumbersATakenName()
		program.Form.RadioButton3CheckedChanged(Nothing, EventArgs.Empty)
		Dim folder = CStr(Registry.GetValue(ProgramFixture.UserKey, "SaveTo", Nothing))
		Dim content = New Byte() {0, 1, 2, 250, 255}

		Assert.Equal(HttpStatusCode.OK, ProgramFixture.Send("photo.jpg", content, 5000))
		Assert.Equal(HttpStatusCode.OK, ProgramFixture.Send("photo.jpg", New Byte() {7}, 5000))

		Assert.Equal(content, File.ReadAllBytes(Path.Combine(folder, "photo.jpg")))
		Assert.Equal(New Byte() {7}, File.ReadAllBytes(Path.Combine(folder, "photo(1).jpg")))

		' A body without the file part, or a SaveTo that can't be written, gets an error answer
		Assert.Equal(HttpStatusCode.BadRequest, ProgramFixture.Send("photo.jpg", content, 5000, "photo"))
		Registry.SetValue(ProgramFixture.UserKey, "SaveTo", Path.Combine(folder, "missing"))
		Assert.Equal(HttpStatusCode.InternalServerError, ProgramFixture.Send("photo.jpg", content, 5000))
		Registry.SetValue(ProgramFixture.UserKey, "SaveTo", folder)
	End Sub

	<Fact>
	Public Sub OpenWritesHarmlessFilesToTheTempFolderAndRefusesDangerousOnes()
		program.Form.RadioButton1CheckedChanged(Nothing, EventArgs.Empty)
		Dim tag = Guid.NewGuid().ToString("N")
		For Each name In {tag & ".jse", tag & ".bat"}
			Assert.Equal(HttpStatusCode.OK, ProgramFixture.Send(name, New Byte() {1}, 5000))
			Assert.False(File.Exists(Path.Combine(Path.GetTempPath(), name)))
		Next

		' Mono hands no document to Process.Start here, so this request gets an error answer.
		Dim text = Encoding.ASCII.GetBytes("hello")
		ProgramFixture.Send(tag & ".txt", text, 2000)
		Assert.Equal(text, File.ReadAllBytes(Path.Combine(Path.GetTempPath(), tag & ".txt")))
		File.Delete(Path.Combine(Path.GetTempPath(), tag & ".txt"))
	End Sub

	<Fact>
	Public Sub DiscoveryAnswersWithTheDisplayName()
		Assert.Equal(program.Form.getServerName(), program.StartBroadcast)

		Registry.SetValue("HKEY_LOCAL_MACHINE\Software\SendToPCServer", "ServerName", "Office PC")
		Using devices As New UdpClient(New IPEndPoint(IPAddress.Loopback, 9083))
			devices.Client.ReceiveTimeout = 5000
			devices.Send(Encoding.ASCII.GetBytes("probe"), 5, "127.0.0.1", 9084)
			Assert.Equal("Office PC", Encoding.ASCII.GetString(devices.Receive(Nothing)))
		End Using
	End Sub
End Class
