Imports System.Threading

''' <summary>Drives the programs' forms in this process, and the programs as processes.</summary>
Public Module UiSupport

    Private standIn As StandIn.ApiServer

    ''' <summary>The API and document server stand-in, with both programs pointed at it.</summary>
    Public Function server() As StandIn.ApiServer
        If standIn Is Nothing Then
            standIn = New StandIn.ApiServer(8795)
            standIn.addTablet("Tableta 1")
            standIn.Start()
            standIn.writeDocumentServerSession()
            Model.http.baseURL = standIn.apiBaseURL
            IxneNix.http.baseURL = standIn.documentServerBaseURL
        End If
        Return standIn
    End Function

    ''' <summary>Logs the signing client's user in, as the Login window would.</summary>
    Public Sub logIn()
        Dim response = New VelbeZo.API.Login().requestToken(server.userMail, server.userPassword)
        settingsCS.localSettings.token = response.value
        settingsCS.localSettings.userName = server.userMail
    End Sub

    Public Sub pumpUntil(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 60)
        Dim watch = Stopwatch.StartNew()
        While Not condition()
            If watch.Elapsed.TotalSeconds > seconds Then Throw New TimeoutException("The condition was not met in " & seconds & " s.")
            Application.DoEvents()
            Thread.Sleep(20)
        End While
    End Sub

    Public Function control(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        Return CType(parent.Controls.Find(name, True).Single, T)
    End Function

    ''' <summary>
    ''' Runs action on the first open form of type T as soon as one is shown, from a timer on this
    ''' thread, so it also reaches the modal dialogs that this thread shows.
    ''' </summary>
    Public Function whenShown(Of T As Form)(ByVal action As Action(Of T)) As Windows.Forms.Timer
        Dim timer As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   Dim form = Application.OpenForms.OfType(Of T).FirstOrDefault
                                   If form IsNot Nothing AndAlso form.Visible Then
                                       timer.Stop()
                                       form.BeginInvoke(Sub() action(form))
                                   End If
                               End Sub
        timer.Start()
        Return timer
    End Function

    ''' <summary>Closes the message boxes open in this process, on whichever thread showed them.</summary>
    Public Function closeMessageBoxes() As Integer
        Dim boxes = Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType.Name.Contains("MessageBox")).ToList
        For Each box In boxes
            box.BeginInvoke(Sub() box.Close())
        Next
        Return boxes.Count
    End Function

    ''' <summary>Keeps closing the message boxes of this process until the timer is stopped.</summary>
    Public Function closeMessageBoxesSoon() As Windows.Forms.Timer
        Dim timer As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub() closeMessageBoxes()
        timer.Start()
        Return timer
    End Function

    Private Function run(ByVal program As String, ByVal arguments As String) As String
        Dim info As New ProcessStartInfo(program, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using process = Diagnostics.Process.Start(info)
            Dim output = process.StandardOutput.ReadToEnd()
            process.WaitForExit()
            Return output
        End Using
    End Function

    ''' <summary>
    ''' Clicks, as a user would, inside the first window of another program whose title is title,
    ''' once it is shown (xdotool, on the X display of the tests). x and y are fractions of the
    ''' window's width and height, as its controls scale with the fonts of the system.
    ''' </summary>
    Public Sub clickInWindow(ByVal title As String, ByVal x As Double, ByVal y As Double)
        Dim window = run("timeout", "120 xdotool search --sync --onlyvisible --name """ & title & """").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).First
        Thread.Sleep(1000)
        Dim geometry = run("xdotool", "getwindowgeometry --shell " & window).Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(l) l.Split("="c)).ToDictionary(Function(p) p(0), Function(p) CInt(p(1)))
        run("xdotool", "mousemove " & CInt(geometry("X") + x * geometry("WIDTH")).ToString & " " & CInt(geometry("Y") + y * geometry("HEIGHT")).ToString & " click 1")
    End Sub

    ''' <summary>Does action on a new background thread, as the test waits elsewhere.</summary>
    Public Sub meanwhile(ByVal action As Action)
        Dim t As New Thread(Sub() action()) With {.IsBackground = True}
        t.Start()
    End Sub

    ''' <summary>The folder where the build puts both programs and their stand-ins.</summary>
    Public ReadOnly Property runFolder As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "run"))

    ''' <summary>A copy of the run folder, so that a program can be changed or configured alone.</summary>
    Public Function copyOfRunFolder() As String
        Dim folder = newFolder()
        For Each file In Directory.GetFiles(runFolder).Where(Function(f) Not f.Contains("\"))
            IO.File.Copy(file, Path.Combine(folder, Path.GetFileName(file)))
        Next
        Return folder
    End Function

    ''' <summary>Sets one appSettings value in a program's .config file.</summary>
    Public Sub setAppSetting(ByVal configPath As String, ByVal key As String, ByVal value As String)
        Dim config = XDocument.Load(configPath)
        config.Descendants("add").Single(Function(e) e.Attribute("key").Value = key).SetAttributeValue("value", value)
        config.Save(configPath)
    End Sub

    Public Function startProgram(ByVal folder As String, ByVal exe As String, ByVal arguments As String) As Process
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(folder, exe) & """ " & arguments) With {.UseShellExecute = False, .WorkingDirectory = folder}
        Return Process.Start(info)
    End Function

    ''' <summary>Ends every process started from folder, as the tests leave dialogs open.</summary>
    Public Function isRunning(ByVal commandLine As String) As Boolean
        Using pgrep = Process.Start(New ProcessStartInfo("pgrep", "-f """ & commandLine & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            pgrep.WaitForExit()
            Return pgrep.ExitCode = 0
        End Using
    End Function

    Public Sub killProgramsIn(ByVal folder As String)
        Process.Start("pkill", "-f """ & folder & """").WaitForExit()
    End Sub

End Module
