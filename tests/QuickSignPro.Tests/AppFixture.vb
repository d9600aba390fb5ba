Imports System.Threading

' All test classes share the one main window, so they run one after another.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

' The program's main window for the tests, made as the program makes it (My.Forms.Main) and run on a
' UI thread of its own, over a fresh user data folder, with no player scan or update check at start.
' Tests run code on its thread with OnUI.
Public Class AppFixture
    Private Shared mMain As QuickSignPro.Main
    Private Shared ReadOnly mLock As New Object

    Public Shared ReadOnly Property Main As QuickSignPro.Main
        Get
            SyncLock mLock
                If mMain Is Nothing Then Start()
            End SyncLock
            Return mMain
        End Get
    End Property

    Public Shared ReadOnly Property UserData As String =
        IO.Path.Combine(IO.Path.GetTempPath(), "qsptest_" & Guid.NewGuid().ToString("N"))

    Private Shared Sub Start()
        ' Under the test host, Application.StartupPath is the host's folder; the program reads its files
        ' (Img, MIBDL, ...) beside itself, and they are copied beside the tests: point it there.
        mono_runtime_set_main_args(1, {IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "QuickSignPro.exe")})
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", UserData)
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", UserData)
        QuickSignPro.My.Settings.ScanOnStartup = False
        QuickSignPro.My.Settings.bCheckForUpdates = False
        QuickSignPro.My.Settings.Save()
        Dim shown As New ManualResetEvent(False)
        Dim ui As New Thread(Sub()
                                 Dim m As QuickSignPro.Main = QuickSignPro.My.Forms.Main
                                 AddHandler m.Shown, Sub() shown.Set()
                                 ' Under Mono a modal loop sees that its dialog was closed only when it next gets a
                                 ' window message or a timer fires; a click sent through Invoke is neither, and no
                                 ' user input comes here. The timer ends such loops, as a user's display would.
                                 Dim wake As New Windows.Forms.Timer With {.Interval = 100}
                                 wake.Start()
                                 mMain = m
                                 Application.Run(m)
                             End Sub)
        ui.IsBackground = True
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
        If Not shown.WaitOne(120000) Then Throw New TimeoutException("the main window did not open")
    End Sub

    <Runtime.InteropServices.DllImport("__Internal")>
    Private Shared Function mono_runtime_set_main_args(argc As Integer, argv As String()) As Integer
    End Function

    Public Shared Function OnUI(Of T)(f As Func(Of T)) As T
        Settle()
        Return CType(Main.Invoke(f), T)
    End Function

    Public Shared Sub OnUI(a As Action)
        Settle()
        Main.Invoke(a)
    End Sub

    ' Waits until the modal loop now running on the UI thread is not a closed dialog's (a dialog that is
    ' hidden, or marked closing by Mono once its DialogResult is set): a step run inside such a loop
    ' can't show that dialog again ("already displayed as a modal dialog").
    Public Shared Sub Settle()
        If Not Main.InvokeRequired Then Return
        For i = 1 To 200
            If Not CBool(Main.Invoke(Function() InClosedDialogLoop())) Then Return
            Thread.Sleep(50)
        Next
    End Sub

    ' Mono's own state, read by reflection: the form of the innermost message loop and its closing flag.
    Private Shared ReadOnly MWFThread As Type = GetType(Application).GetNestedType("MWFThread", Reflection.BindingFlags.NonPublic)
    Private Shared ReadOnly CurrentThread As Reflection.PropertyInfo = MWFThread.GetProperty("Current", Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
    Private Shared ReadOnly LoopContext As Reflection.PropertyInfo = MWFThread.GetProperty("Context", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
    Private Shared ReadOnly Closing As Reflection.FieldInfo = GetType(Form).GetField("closing", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)

    Private Shared Function InClosedDialogLoop() As Boolean
        Dim context = CType(LoopContext.GetValue(CurrentThread.GetValue(Nothing)), ApplicationContext)
        Dim f = If(context Is Nothing, Nothing, context.MainForm)
        Return f IsNot Nothing AndAlso f.Modal AndAlso (Not f.Visible OrElse CBool(Closing.GetValue(f)))
    End Function
End Class
