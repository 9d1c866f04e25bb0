Imports System.Runtime.ExceptionServices
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs each test on one thread with a Windows Forms message loop, as the program's own main
''' thread, so that forms, timers and the DHCP listeners' progress reports work as in the program.
''' The main window (the default instance that MyApplication shows) is shown first, in an empty
''' folder. Under Mono each loaded FrmMain binds UDP 67 and 68 again, and the newest gets the packets.
''' </summary>
Friend Module UI
    Private Context As SynchronizationContext

    Private Function Start() As SynchronizationContext
        Dim made As SynchronizationContext = Nothing
        Dim ready As New ManualResetEvent(False)
        Dim loopThread As New Thread(Sub()
                                         made = New WindowsFormsSynchronizationContext()
                                         SynchronizationContext.SetSynchronizationContext(made)
                                         InNewFolder()
                                         ClearSettings()
                                         MainWindow.Show()
                                         ready.Set()
                                         Application.Run()
                                     End Sub)
        loopThread.IsBackground = True
        loopThread.SetApartmentState(ApartmentState.STA)
        loopThread.Start()
        ready.WaitOne()
        Return made
    End Function

    Public ReadOnly Property MainWindow() As FrmMain
        Get
            Return Global.REDAlert.My.MyProject.Forms.FrmMain
        End Get
    End Property

    Public Sub Run(ByVal test As Action)
        Dim failure As ExceptionDispatchInfo = Nothing
        If Context Is Nothing Then Context = Start()
        Context.Send(Sub(state)
                         Try
                             test()
                         Catch ex As Exception
                             failure = ExceptionDispatchInfo.Capture(ex)
                         End Try
                     End Sub, Nothing)
        If failure IsNot Nothing Then failure.Throw()
    End Sub

    ''' <summary>Pumps the message loop until the condition holds or the time is up.</summary>
    Public Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 10) As Boolean
        Dim until As Date = Now.AddSeconds(seconds)
        Do Until condition()
            If Now > until Then Return False
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
        Return True
    End Function

    ''' <summary>The program reads its marker files and writes its log in the working folder.</summary>
    Public Sub InNewFolder()
        Environment.CurrentDirectory = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    End Sub

    ''' <summary>
    ''' A new main window, loaded in a new folder that holds the given files: each name is
    ''' followed by the file's text.
    ''' </summary>
    Public Function LoadedWithFiles(ByVal ParamArray files() As String) As FrmMain
        InNewFolder()
        For i As Integer = 0 To files.Length - 1 Step 2
            File.WriteAllText(files(i), files(i + 1))
        Next
        Dim form As New FrmMain
        form.Show()
        Return form
    End Function

    ''' <summary>The settings that the Options menu saves, so that no run starts from another's.</summary>
    Public Sub ClearSettings()
        If GetAllSettings("RedAlert", "Detect") IsNot Nothing OrElse GetAllSettings("RedAlert", "Factory") IsNot Nothing _
            OrElse GetAllSettings("RedAlert", "Royalty") IsNot Nothing Then DeleteSetting("RedAlert")
    End Sub

    Public Function Log() As String
        Return String.Concat(Directory.GetFiles(".", "Scan-*.log").Select(Function(f) File.ReadAllText(f)))
    End Function

    Public Function Rows(ByVal form As FrmMain, ByVal mac As String) As List(Of DetectedDevice)
        Return form.pnlDetectedReds.Controls.Cast(Of DetectedDevice)().Where(Function(d) d.MAC = mac).ToList()
    End Function

    Public Function Lease(ByVal mac As String, Optional ByVal ip As String = "0.0.0.0") As FrmMain.DHCP
        Dim d As New FrmMain.DHCP
        d.MAC = mac
        d.IP = ip
        Return d
    End Function
End Module
