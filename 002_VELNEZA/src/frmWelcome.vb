' Shows a welcome screen whose caption and labels are built from shared name globals, with a
' progress bar beneath them. Loading positions Zast, composes sApplName and lays out the labels
' and bar. show_ProgressBar_Value steps Zast's bar and wraps it back to the start so it can keep
' moving. btnOk_Click sets User_Clicked_OK, waits for the bar to fill or five seconds to pass,
' then sets Zast_Close_Flag. Closing the form hides it once User_Clicked_OK is set and otherwise
' ends the application.
Option Explicit On ' erzwingt explizite Deklaration von Variablen
              ' Diese Option ist standardmäßig EIN.
Imports System.ComponentModel
Public Class frmWelcome
    ''' <summary>
    ''' Decides in frmWelcome_Closing whether a close only hides the form (True) or ends the
    ''' application (False).
    ''' </summary>
    Private User_Clicked_OK As Boolean = False


    Private Sub Form1_Load(ByVal sEnder As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Zast.Top = 0
        Zast.Left = 0
        Zast.Height = 170
        Zast.Width = 450

        ' Clearing the suffix when the total option is off keeps it out of sApplName, giving
        ' prefix & "-" & name & "-V2.00".
        If BD_Total.Flag_Show_Total_Option = False Then
            WL_SUFFIX_Name = ""
        End If

        sApplName = WL_PREFIX_Name & "-" & WLApplicationName & WL_SUFFIX_Name & "-V2.00"
        Me.Text = WLWelcomeTo_Text & " " & sApplName
        Do_Labels2()
        Me.BringToFront()
    End Sub


    Private Sub btnOk_Click(ByVal sEnder As System.Object, ByVal e As System.EventArgs)
        ProgressBar1.Visible = True
        Dim t1 As Integer = GetTickCount()
        Dim t2 As Integer = 5000
        User_Clicked_OK = True
        While (ProgressBar1.Value < ProgressBar1.Maximum)
            Me.Text = ProgressBar1.Value & "   " & ProgressBar1.Maximum
            System.Windows.Forms.Application.DoEvents()
            ' The tick difference ends the wait after 5000 ms even if the bar never reaches
            ' Maximum, while DoEvents lets other code advance the bar meanwhile.
            If GetTickCount() - t1 > t2 Then
                Exit While
            End If
        End While

        Zast_Close_Flag = True

    End Sub


    Private Sub frmWelcome_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim x As Boolean = e.Cancel
        ' Cancelling the close when User_Clicked_OK is True keeps the form alive but hidden.
        e.Cancel = User_Clicked_OK
        If e.Cancel = False Then
            Do_End_Application()
        Else
            Me.Hide()
            e.Cancel = True
        End If

    End Sub


    Sub Do_Labels2()

        Me.LbLWelcomTo.Text = WLWelcomeTo_Text
        Me.LbL_ELRELIO_WIM.Text = WL_PREFIX_Name

        If BD_Total.Flag_Show_Total_Option = False Then
            WL_SUFFIX_Name = ""
        End If

        Me.LbLCalib.Text = WLApplicationName & WL_SUFFIX_Name & "-V2.00"
        Me.LbLAutosize.Text = LbLCalib.Text

        Dim ctl As Control
        Dim w1, h1 As Integer
        w1 = 0
        h1 = 0

        For Each ctl In Me.Controls
            If ctl.Tag = "LBL" Then
                Me.LbLAutosize.Text = ctl.Text & "    "
                ctl.Font = LbLAutosize.Font
                If w1 < LbLAutosize.Width Then
                    w1 = LbLAutosize.Width
                    h1 = LbLAutosize.Height
                End If

            End If
        Next

        ' Every label tagged "LBL" then gets a fixed 400 x 26 size, so the widths measured above
        ' do not carry into the layout.
        w1 = 400
        h1 = 26

        For Each ctl In Me.Controls
            If ctl.Tag = "LBL" Then


                ctl.Width = w1
                ctl.Height = h1


            End If
        Next


        Dim t1, t2, t3, t4 As Single
        t1 = 20
        t2 = 20

        ' Top offset is 30% of the height left after three labels, e.g. height 170 gives 0.3 *
        ' (170 - 78) = 27.6, rounded to 28.
        t1 = CSng(0.30 * (Me.Height - 3 * h1))
        t2 = CSng(0.50 * (Me.Width - 1 * w1))
        t2 = 20

        Me.Refresh()


        ' Stacks the three labels directly, then the footer at a fifth of a label's height, then
        ' the progress bar.
        LbLWelcomTo.Top = CInt(t1)
        LbL_ELRELIO_WIM.Top = LbLWelcomTo.Top + LbLWelcomTo.Height
        LbLCalib.Top = LbL_ELRELIO_WIM.Top + LbL_ELRELIO_WIM.Height
        LbLCalib.Height = LbLCalib.Height

        LbLWelcomTo.Left = CInt(t2)
        LbL_ELRELIO_WIM.Left = CInt(t2)
        LbLCalib.Left = CInt(t2)

        LBLFoot.Text = ""
        LBLFoot.Left = LbLCalib.Left
        LBLFoot.Top = LbLCalib.Top + LbLCalib.Height
        LBLFoot.Width = LbLCalib.Width
        LBLFoot.Height = CInt(0.2 * LbLCalib.Height)

        ProgressBar1.Top = LBLFoot.Top + LBLFoot.Height
        ProgressBar1.Left = LBLFoot.Left
        ProgressBar1.Width = LBLFoot.Width
        ProgressBar1.Visible = True
        ProgressBar1.Value = 2
        t3 = 32
        t4 = 8
    End Sub

    Sub show_ProgressBar_Value()
        Dim d1 As Integer
        d1 = 1
        Try
            If (Zast.Visible) Then
                Zast.BringToFront()
            End If
            ' Steps by d1 until three steps short of Maximum, then restarts at d1, e.g. Maximum
            ' 100 runs up to 97 and wraps to 1.
            If Zast.ProgressBar1.Value < Zast.ProgressBar1.Maximum - (3 * d1) Then
                Zast.ProgressBar1.Value += d1
            Else
                Zast.ProgressBar1.Value = d1
            End If
            Zast.ProgressBar1.Refresh()
        Catch exp As Exception
            System.Diagnostics.Debugger.Break()
        End Try
    End Sub

End Class
