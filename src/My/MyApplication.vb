' Handles application-wide events. Startup configures Logger, parses the command line through
' CommandSwitch and chooses the main form; later handlers log unhandled exceptions and network
' changes. Logger is set up before parsing, so a parsing failure is already written to the log
' file.
Imports System.IO
Imports System.Reflection
Imports RL3.Utilities
Imports System.Collections.Generic

Namespace My

    Partial Friend Class MyApplication

        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup

            Try
                '事前処理
                'ログ出力設定はこちらで行う(すべての既定値がVBの標準仕様と異なるため)
                Dim exeFileName As String = Assembly.GetExecutingAssembly().Location
                Dim exePath As String = Path.GetDirectoryName(exeFileName)
                ' The log sits beside the executable and is named after the assembly plus the
                ' start date in yyyy_MM_dd form, so a run crossing midnight keeps writing to the
                ' first day's file.
                Logger.LogFilePath = exePath + "\" + My.Application.Info.AssemblyName + "_" + DateTime.Today.ToString("yyyy_MM_dd") + ".log"
                Logger.LogOutLevel = Logger.LEVEL.TRACE '既定はERROR
                Logger.ErrorMailSend = False
                Logger.ErrorMailsmtpHostName = "mail.example"
                Dim toList As New List(Of String)
                toList.Add("app-error@mail.example")
                Logger.ErrorMailtoAddressList = toList
                Logger.ErrorMailfromAddress = "app-error@mail.example"

                ' An unknown switch throws here and ends the start as any failure above does.
                CommandSwitch.SetArgs(e.CommandLine)
                ' /cm:imp and /cm:exp run one import or export in MainCmdForm; otherwise
                ' OnCreateMainForm opens the wizard.
                If CommandSwitch.CtlMode = SharedParameter.KeyImport OrElse CommandSwitch.CtlMode = SharedParameter.KeyExport Then
                    ' Any other /cm: value, or none, leaves MainForm as it is.
                    Me.MainForm = Global.Localinfo.MainCmdForm
                End If

            Catch ex As Exception
                Logger.WarnOut("[MyApplication][MyApplication_Startup]->Exception", ex)
                ' Startup errors are shown to the user, and the process then ends with exit code
                ' 1, so no main form opens.
                System.Windows.Forms.MessageBox.Show(ex.Message, "起動エラー", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand)
                Environment.Exit(1)
            End Try

        End Sub

        Private Sub MyApplication_StartupNextInstance(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs) Handles Me.StartupNextInstance

        End Sub

        Private Sub MyApplication_Shutdown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shutdown

        End Sub

        Private Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            Dim message As String = "ハンドルされていない例外がアプリケーションで発生しました。"
            ' error
            Logger.ErrorOut(message, e.Exception)
            ' After logging at error level, the process ends at once with exit code 1.
            Environment.Exit(1)
        End Sub

        Private Sub MyApplication_NetworkAvailabilityChanged(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.Devices.NetworkAvailableEventArgs) Handles Me.NetworkAvailabilityChanged
            ' The entry is prefixed with assembly name, version and the operating-system user
            ' name, so lines from different users and builds can be told apart.
            Dim mainMessage = "[" + My.Application.Info.AssemblyName + " " + My.Application.Info.Version.ToString + "]" + "[" + Environment.UserName + "]"
            Logger.InfoOut(mainMessage + " IsNetworkAvailable -> " + e.IsNetworkAvailable.ToString)
        End Sub

    End Class

End Namespace
