Option Strict On
Option Explicit On


Namespace My

    Partial Friend Class MyApplication

        Dim cmdLineList As New List(Of String)

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()>
        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = True
            Me.EnableVisualStyles = True
            Me.SaveMySettingsOnExit = True
            Me.ShutDownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()>
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.SELTEVIO.FEForma1
        End Sub

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()>
        Protected Overrides Sub OnCreateSplashScreen()
            Me.SplashScreen = Global.SELTEVIO.SplashScreen1
        End Sub

        Public ReadOnly Property CmdLineListProperty() As List(Of String)
            Get
                Return cmdLineList
            End Get
        End Property

        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            ' for the initial start
            If My.Application.CommandLineArgs.Count > 0 Then
                For Each argx As String In My.Application.CommandLineArgs
                    cmdLineList.Add(argx)
                Next
            End If
            StartMain.Main()
        End Sub

        Private Sub MyApplication_StartupNextInstance(sender As Object, e As Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs) Handles Me.StartupNextInstance
            ' for the next start - SELTEVIO is already running
            If (e.CommandLine.Count > 0) Then
                cmdLineList.Clear()
                For Each argx As String In e.CommandLine
                    cmdLineList.Add(argx)
                Next
            End If
            StartMain.CmdLineArgs = My.Application.CmdLineListProperty
            StartMain.AnaCmd()
            My.Forms.FEForma1.SetStartFlt(StartMain.CmdSearchGenus, StartMain.CmdSearchSpecies)
            My.Forms.FEForma1.Activate()
            My.Forms.FEForma1.Reload()
        End Sub

        Private Sub MyApplication_UnhandledException(sender As Object, e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            MessageBox.Show(SplashScreen, "Error durign start of SELTEVIO: " + e.Exception.Message, "Exit SELTEVIO", MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.ExitApplication = True
        End Sub

        Protected Overrides Function OnInitialize(commandLineArgs As System.Collections.ObjectModel.ReadOnlyCollection(Of String)) As Boolean
            MinimumSplashScreenDisplayTime = 2000
            Return MyBase.OnInitialize(commandLineArgs)
        End Function

    End Class

End Namespace
