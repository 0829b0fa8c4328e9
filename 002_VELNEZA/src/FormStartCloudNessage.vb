''' <summary>
''' Shows a cloud-start dialog that polls for a hello response once the start button is pressed.
''' Each timer tick calls the response getter and succeeds only if the reply contains "Hello";
''' otherwise it keeps going until the shared attempt counter passes 20. The attempt count, success
''' count and got-hello flag live in KeepAlive, so other code can read them after the form closes.
''' The timer is turned off before each poll and turned back on only after a reply without "Hello".
''' The Skip and change-port buttons close the form without polling.
''' </summary>
Public Class FormStartCloudNessage

    Private Sub Timer_WelcomeToCloud()

        ' The count rises once per tick, so this branch runs on the 21st tick after the reset in
        ' the start handler.
        KeepAlive.iFlag_ElrelioBat_is_Hello = KeepAlive.iFlag_ElrelioBat_is_Hello + 1
        'Я БУДУ ЖДАТЬ 10 СЕКУНД ОТВЕТА
        If KeepAlive.iFlag_ElrelioBat_is_Hello > 20 Then
            TimerWelcome.Enabled = False
            ' Flag_got_hello is set here even though no hello arrived, so it reads the same after
            ' a timeout as after a success.
            KeepAlive.Flag_got_hello = True

            GlobalConsts.Delay(1111)
            Close()

        Else
            If KeepAlive.Flag_got_hello Then
                TimerWelcome.Enabled = False
                LbLSwitchTriggerMsg.Text = "SUCCESS"
                LbLSwitchTriggerMsg.Refresh()
                GlobalConsts.Delay(1111)
                Close()
            Else

                TimerWelcome.Enabled = False
                Dim currHelloString As String = ""
                currHelloString = KeepAlive.GetResponse_CVC_HelloNew()

                ' The search is case-sensitive. "Hello" anywhere in the reply counts, and a reply
                ' without it gives -1.
                Dim startPos As Integer = currHelloString.IndexOf("Hello")
                If startPos >= 0 Then
                    KeepAlive.iFlag_ElrelioBat_is_Hello_success = KeepAlive.iFlag_ElrelioBat_is_Hello_success + 1
                    LbLNextCloudMessage.Text = "SUCCESS"
                    LbLNextCloudMessage.ForeColor = Color.Red
                    LbLNextCloudMessage.Refresh()

                    LbLSwitchTriggerMsg.Text = KeepAlive.iFlag_ElrelioBat_is_Hello & "   +" & KeepAlive.iFlag_ElrelioBat_is_Hello_success & " SUCCESS"

                    LbLSwitchTriggerMsg.ForeColor = Color.Red
                    LbLSwitchTriggerMsg.Refresh()
                    KeepAlive.Flag_got_hello = True
                    TimerWelcome.Enabled = False
                    GlobalConsts.Delay(1111)
                    Close()

                Else
                    ' With attempts 3 and no successes, this shows "3   +0".
                    LbLSwitchTriggerMsg.Text = KeepAlive.iFlag_ElrelioBat_is_Hello & "   +" & KeepAlive.iFlag_ElrelioBat_is_Hello_success
                    LbLNextCloudMessage.Text = KeepAlive.csNextCloudMessage
                    TimerWelcome.Enabled = True
                End If
            End If
        End If
    End Sub

    Private Sub TimerWelcome_Tick(sender As Object, e As EventArgs) Handles TimerWelcome.Tick
        Timer_WelcomeToCloud()
    End Sub

    Private Sub BtnStartCloud_Click(sender As Object, e As EventArgs) Handles BtnStartCloud.Click
        TimerWelcome.Enabled = True
        BtnSkip.Enabled = False
        ' Only the attempt counter is reset here; the success counter keeps its earlier value.
        KeepAlive.iFlag_ElrelioBat_is_Hello = 0
        BtnStartCloud.Enabled = False
        LbLNextCloudMessage.Text = ""
        LbLSwitchTriggerMsg.Text = "Wait please..."

    End Sub

    Private Sub FormStartCloudNessage_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The texts must be initialised before the two labels below read them.
        KeepAlive.InitCloudTexts()
        Text = "BASIC DISPLAY CLOUD START"
        LbLStartCloudMessage.Text = KeepAlive.csStartCloudMessage
        LbLNextCloudMessage.Text = KeepAlive.csNextCloudMessage
        LbLSwitchTriggerMsg.Text = ""
    End Sub

    Private Sub BtnSkip_Click(sender As Object, e As EventArgs) Handles BtnSkip.Click
        GlobalConsts.Master_M_Form.StartOK_counter = 20
        GlobalConsts.zast.WindowState = FormWindowState.Normal
        Close()
    End Sub

    Private Sub BtnChangePort_Click(sender As Object, e As EventArgs) Handles BtnChangePort.Click
        System.IO.File.Delete(ELRELIO_BAT_COMMON.LastPortConfig_file)
        Close()
    End Sub
End Class
