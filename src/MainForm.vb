Imports System.IO
Imports System.Threading
Imports System.Net
Imports System.Net.Sockets


Public Partial Class MainForm
	''' <summary>
	''' Selecting this option makes incoming files be written to the SaveTo folder without being
	''' opened, because ListenerCallback reads Autosave for that choice.
	''' </summary>
	Public Sub RadioButton3CheckedChanged(sender As Object, e As EventArgs)
		My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\SendToPCServer", "Open", "false")
		My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\SendToPCServer", "Save", "false")
		My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\SendToPCServer", "Autosave", "true")
	End Sub
	''' <summary>
	''' Stores the Save choice, which clears Open and Autosave. ListenerCallback acts only on Open
	''' and Autosave, so while this option is set, received files are neither opened nor saved.
	''' </summary>
	Public Sub RadioButton2CheckedChanged(sender As Object, e As EventArgs)
		My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\SendToPCServer", "Open", "false")
		My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\SendToPCServer", "Save", "true")
		My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\SendToPCServer", "Autosave", "false")
	End Sub
	
	''' <summary>
	''' A single listener is shared by every worker thread started in the constructor and is stopped
	''' when the form closes.
	''' </summary>
	Private Shared Listener As New HttpListener()
	Private Shared saveDialog As New SaveFileDialog()
	
	''' <summary>
	''' Used by ListenerCallback, alongside its fixed list of extensions, to turn away file types
	''' that Windows treats as risky to open.
	''' </summary>
	Private Declare Unicode Function AssocIsDangerous Lib "shlwapi.dll" (ByVal pszAssoc As String) As Boolean



	Public Sub New()
		' The Me.InitializeComponent call is required for Windows Forms designer support.
		Me.InitializeComponent()

		' Announces the server name by broadcast to port 9083 at startup. A failed send is
		' ignored, so the form still opens when no network is available.
		Dim bufServerName() As Byte = System.Text.Encoding.ASCII.GetBytes(getServerName)
		Dim udpClient As New UdpClient()
		udpClient.EnableBroadcast = True
		
		Try
			udpClient.Send(bufServerName, bufServerName.Length, getBroadcastAddress, 9083)
		Catch
		End Try
		udpClient.Close()
		
		Dim udpResponseThread As New System.Threading.Thread(AddressOf udpResponder)
		udpResponseThread.IsBackground = True
		udpResponseThread.Start()
		
		' The wildcard prefix accepts requests on port 9085 for any host name.
		Listener.Prefixes.Add("http://*:9085/")
		Listener.Start()

		' The range is inclusive, so 41 threads each keep one pending GetContext call and can
		' serve uploads at the same time.
		For x As Integer = 0 To 40
			Dim listenerWorker As New System.Threading.Thread(AddressOf ListenerThread)
			listenerWorker.IsBackground = True
			listenerWorker.Start()
		Next


		Dim openRegistryValue = CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\SendToPCServer", "Open", ""))
		
		' A missing Open value means first run, so the default becomes Open with the other two
		' choices off.
		If openRegistryValue = "" Then
			My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\SendToPCServer", "Open", "true")
			My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\SendToPCServer", "Save", "false")
			My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\SendToPCServer", "Autosave", "false")
		End If
		
		Dim saveRegistryValue = CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\SendToPCServer", "Save", ""))
		Dim autosaveRegistryValue = CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\SendToPCServer", "Autosave", ""))
		
		' radioButton1 is the fallback choice. A later check of radioButton2 or radioButton3
		' replaces it when the stored value is "true".
		radioButton1.Checked = True
		If saveRegistryValue = "true" Then radioButton2.Checked = true
		If autosaveRegistryValue = "true" Then radioButton3.Checked = True

		
		Dim folder = CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\SendToPCServer", "SaveTo", ""))
		If folder = "" Then
			folder = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
			My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\SendToPCServer", "SaveTo", folder)
		End If
		textBox1.Text = folder
	End Sub
	
	
	''' <summary>
	''' Waits for each request to complete before starting the next one. Once Listener has been
	''' stopped or closed, BeginGetContext throws and the thread ends.
	''' </summary>
	Private Shared Sub ListenerThread()
		Dim stopped As Boolean = False
		While Not stopped
			Try
				Dim result As IAsyncResult = Listener.BeginGetContext(AddressOf ListenerCallback, Listener)
				result.AsyncWaitHandle.WaitOne()
			Catch
				stopped = True
			End Try
		End While
	End Sub
	
	
	Private Shared Sub ListenerCallback(StateObject As IAsyncResult)
	Dim response As HttpListenerResponse = Nothing
	Try
		Dim listener As HttpListener = DirectCast(StateObject.AsyncState, HttpListener)
		Dim context As HttpListenerContext = listener.EndGetContext(StateObject)
		response = context.Response

		' The file name comes from the URL path. For example, "/dir/photo.jpg" becomes
		' "dirphoto.jpg" once the slashes are removed, and GetFileName then strips anything before
		' a backslash.
		Dim strName As String = context.Request.Url.LocalPath
		strName = strName.Replace("/", "")
		strName = Path.GetFileName(strName)
		
		Dim myreader As New StreamReader(context.Request.InputStream)
		Dim body As String = myreader.ReadToEnd
		
		' Walks the multipart text to the base64 payload. For the text name="file" … Content-Type:
		' x CR LF CR LF data CR LF --Boundary, the first CR skip leaves LF CR LF data. Taking the
		' next CR's index (1) plus 2 lands on "data", and the final cut drops the CR LF before the
		' boundary. If a marker is missing, IndexOf returns -1 and Substring throws.
		body = body.Substring(body.IndexOf("name=""file"""))
		body = body.Substring(body.IndexOf("Content-Type:"))
		body = body.Substring((body.IndexOf(ControlChars.Cr) + 1))
		body = body.Substring((body.IndexOf(ControlChars.Cr) + 2))
		body = body.Substring(0, (body.IndexOf("--Boundary") - 2))
		myreader.Close()
		
		
		Dim fileBytes As Byte() = Convert.FromBase64String(body)
		

		Dim openVal As String = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\SendToPCServer", "Open", "")
		Dim saveVal = CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\SendToPCServer", "Save", ""))
		Dim autosaveVal = CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\SendToPCServer", "Autosave", ""))
							
		' Open and Autosave hold the strings "true" or "false", as written by the radio-button
		' handlers, so CBool turns them into flags.
		If CBool(openVal) Then
		
			Dim extension = Path.GetExtension(strName)
			extension = extension.ToLower
			
			' A blocked extension is skipped silently, and the request still gets 200 OK.
			If extension = ".bat" Or extension = ".com" Or extension = ".exe" Or extension =".pif" Or extension = ".vbs" OrElse (extension <> "" AndAlso AssocIsDangerous(extension)) Then
				' DO Nothing For Security Reasons
				else
				
				' The file is written to the temp folder under its received name and opened with
				' its associated program. A later file with the same name overwrites it.
				File.WriteAllBytes(Path.GetTempPath & "\" & strName, fileBytes)
				Process.Start( Path.GetTempPath & "\" & strName)
			End If
		End If
							
		If CBool(autosaveVal) Then
		
		Dim folder = CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\SendToPCServer", "SaveTo", ""))
		
		Dim saveToFileName as String = folder & "\" & strName
		Dim count as Integer = 0
			Dim filenamenoextension As string = folder & "\" & Path.GetFileNameWithoutExtension(saveToFileName)
		Dim extension = Path.GetExtension(saveToFileName)
		Dim filename As String = filenamenoextension & extension

		' Finds the first free name. For example, if C:\Docs\a.txt already exists, the loop tries
		' a(1).txt, then a(2).txt, and so on.
		While File.Exists(filename)
			count = count + 1
			filename = filenamenoextension & "(" & count & ")" & extension
		End While
								
		File.WriteAllBytes(filename, fileBytes)

		End If


		
		response.StatusCode = HttpStatusCode.OK
		response.Close()
		
	Catch ex As Exception
		' A body without the file part gets 400, a file that can't be written or opened 500
		Try
			' The check on response keeps a failure before a context was obtained from throwing a
			' second time inside the handler.
			response.StatusCode = If(TypeOf ex Is ArgumentException OrElse TypeOf ex Is FormatException, HttpStatusCode.BadRequest, HttpStatusCode.InternalServerError)
			response.Close()
		Catch
		End Try
	End Try
	End Sub
	
	

	
	''' <summary>
	''' Reads the display name from HKEY_LOCAL_MACHINE and seeds it with the computer name on first
	''' use. Writing there can fail without administrator rights, and in that case the computer name
	''' is returned instead.
	''' </summary>
	Public Function getServerName() As String
	Try
		Dim servername = CStr(My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\SendToPCServer", "ServerName", Nothing))
		If IsNothing(servername) Then
			servername = My.Computer.Name
			My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\Software\SendToPCServer", "ServerName", servername)
		End If
		getServerName = servername
	Catch
		getServerName = My.Computer.Name
	End Try
	End Function
	
	
	' Where the start and goodbye broadcasts go: BroadcastAddress, else 255.255.255.255
	Public Function getBroadcastAddress() As String
		' If() yields the default only when the registry value is absent, which GetValue reports
		' as Nothing.
		getBroadcastAddress = If(CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\SendToPCServer", "BroadcastAddress", Nothing)), "255.255.255.255")
	End Function
	
	
	' Listens for udp packets on port 9084 and then responds with the server name
	Public  Sub udpResponder()
		While(True)
		Try
			' The socket is bound anew for each packet and closed afterwards. The reply goes to
			' port 9083 at the sender's address, the same port as the startup broadcast.
			Dim udpListen as new UdpClient(9084)
			Dim groupEndPoint as new IPEndPoint(IPAddress.Any,9084)
			Dim bytes() As byte = udpListen.Receive(groupEndPoint)
			
			Dim remoteIP as string = groupEndPoint.Address.ToString()
			
			Dim bufServerName() As Byte = System.Text.Encoding.ASCII.GetBytes(getServerName)
			Dim udpClient As New UdpClient()
		
		
			Try
				udpClient.Send(bufServerName, bufServerName.Length, remoteIP, 9083)
			Catch
			End Try
			
			udpListen.Close()
			udpClient.Close()
		Catch			
		End Try
		End While
	End Sub
	
	Sub MainFormFormClosing(sender As Object, e As FormClosingEventArgs)
		' Resume Next lets each shutdown step run even if an earlier one fails, so the goodbye
		' broadcast, the name prefixed with "-", is still attempted.
		On Error Resume Next
		' Stopping the listener makes each worker's BeginGetContext throw, which ends those loops.
		Listener.Stop
		Listener.Close
		Dim bufServerName() As Byte = System.Text.Encoding.ASCII.GetBytes("-" & getServerName)
		Dim udpClient As New UdpClient()
		udpClient.EnableBroadcast = True
		udpClient.Send(bufServerName, bufServerName.Length, getBroadcastAddress, 9083)
		End
	End Sub
	
	Public Sub RadioButton1CheckedChanged(sender As Object, e As EventArgs)
		My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\SendToPCServer", "Open", "true")
		My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\SendToPCServer", "Save", "false")
		My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\SendToPCServer", "Autosave", "false")
	End Sub
	''' <summary>
	''' The chosen folder is stored as SaveTo, which ListenerCallback reads for every autosaved
	''' file.
	''' </summary>
	Public Sub Button1Click(sender As Object, e As EventArgs)
		Dim folderBrowser as new FolderBrowserDialog
		if folderBrowser.ShowDialog()=DialogResult.OK then
		My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\SendToPCServer", "SaveTo", folderBrowser.SelectedPath)
		textBox1.Text = folderBrowser.SelectedPath
		End if
	End Sub
	Public Sub ToolStripMenuItem1Click(sender As Object, e As EventArgs)
		
	End Sub
	
	Public Sub ToolStripMenuItem3Click(sender As Object, e As EventArgs)
		End
	End Sub
	
	Public Sub ToolStripMenuItem4Click(sender As Object, e As EventArgs)
	Try
		' InputBox returns an empty string on Cancel, so nothing is changed in that case. The
		' catch covers a registry write refused without administrator rights.
		Dim serverName = InputBox("Enter the name you want this device to show as on iPADs/iPhones", "Display Name", CStr(My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\SendToPCServer", "ServerName", "")))
		If serverName <> "" then
			My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\Software\SendToPCServer", "ServerName", serverName)
			' Need to restart for it to take effect
			Process.Start(Application.ExecutablePath)
			End		
		End If
	Catch
		MsgBox("SendToPCServer must be run as administrator to be able to set the name")
	End Try
	End Sub
	
	''' <summary>
	''' Opens the instructions page in the default browser.
	''' </summary>
	Public Sub ToolStripMenuItem5Click(sender As Object, e As EventArgs)
		Process.Start("http://www.sendtopc-help.example/instructions/")
	End Sub
End Class
