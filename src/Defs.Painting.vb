' Draws the instrument view's LCD area and sets which frmLT51View controls are visible for the
' current display mode. paint_ConfigScreen picks the DMM or graph view from the configured
' measurement mode and stores the choice in LCDDisplay, which paint_LCDScreen then reads to choose
' a renderer and a button set. CommsDelay waits on a form timer while still pumping window
' messages, and ClipPoint clamps a y coordinate to the graph's vertical range. Option Strict Off
' allows the late-bound tmrComms access in CommsDelay.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Drawing
Imports Microsoft.VisualBasic.Compatibility

Partial Module Defs

    Sub CommsDelay(ByVal obj As Object, ByRef delaytime As Integer)
        obj.tmrComms.Enabled = False
        ' The flag is cleared before the timer is re-enabled, so an earlier expiry cannot end this
        ' wait at once. The loop exits only when TimerExpired becomes True, and DoEvents keeps the
        ' UI and timer ticks running meanwhile.
        TimerExpired = False
        obj.tmrComms.Interval = delaytime
        obj.tmrComms.Enabled = True
        Do
            System.Windows.Forms.Application.DoEvents()
        Loop Until TimerExpired = True
    End Sub

    ''' <summary>
    ''' Clamps p to the range GRAPH_Y_OFS through GRAPH_Y_OFS + Num_Y_Values. For example, with an
    ''' offset of 10 and 100 values, 150 becomes 110 and 5 becomes 10.
    ''' </summary>
    Function ClipPoint(ByRef p As Short) As Short
        ' to stay in bounds
        If p < GRAPH_Y_OFS Then
            Return GRAPH_Y_OFS
        ElseIf p > Num_Y_Values + GRAPH_Y_OFS Then
            Return Num_Y_Values + GRAPH_Y_OFS
        End If
        Return p
    End Function

    Public Sub paint_ConfigScreen(ByVal gr As Graphics)
        Try
            gr.TextRenderingHint = System.Drawing.Text.TextRenderingHint.SingleBitPerPixelGridFit
            If FindTestString(ConfigData(MEASMODE)) <> "" Then
                ' The DMMMODE bit picks the DMM view, otherwise the graph view. The choice is
                ' stored in LCDDisplay so that paint_LCDScreen draws the same view.
                If (ConfigData(MEASMODE) And DMMMODE) Then
                    LCDDisplay = LCDDMMDISPLAY
                    showDMMData(gr)
                Else
                    LCDDisplay = LCDCRODISPLAY
                    ShowGraphData(gr)
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Sub paint_LCDScreen(ByVal gr As Graphics)
        Try
            gr.TextRenderingHint = System.Drawing.Text.TextRenderingHint.SingleBitPerPixelGridFit
            If LCDDisplay = LCDGRAPHDISPLAY Or LCDDisplay = LCDRECORDERDISPLAY Then
                enableGraphControls()
            Else
                disableGraphControls()
            End If
            ' copy image function always available
            frmLT51View.btnCopyImage.Visible = True
            ' save test button only for DMM, graph
            frmLT51View.btnSaveTest.Visible = False
            ' zoom buttons only for recorder graph
            frmLT51View.btnZoomIn.Visible = False
            frmLT51View.btnZoomOut.Visible = False
            frmLT51View.optDateDisplay.Visible = False
            frmLT51View.optTimerDisplay.Visible = False
            ' The screen view is drawn only once upload bytes exist. With none, control falls to
            ' the final branch, which hides the copy button and calls UpdateScreen.
            If LCDDisplay = LCDSCREENDISPLAY And UploadScreenBytes > 0 Then
                showScreenData(gr)
            ElseIf LCDDisplay = LCDDMMDISPLAY Then
                frmLT51View.btnSaveTest.Visible = True
                showDMMData(gr)
            ElseIf LCDDisplay = LCDGRAPHDISPLAY Then
                frmLT51View.btnSaveTest.Visible = True
                ShowGraphData(gr)
            ElseIf LCDDisplay = LCDRECORDERDISPLAY Then
                frmLT51View.btnSaveTest.Visible = True
                ' zoom buttons only for recorder graph
                frmLT51View.btnZoomIn.Visible = True
                frmLT51View.btnZoomOut.Visible = True
                frmLT51View.optDateDisplay.Visible = True
                frmLT51View.optTimerDisplay.Visible = True
                ShowRecGraphData(gr)
            Else
                frmLT51View.btnCopyImage.Visible = False
                UpdateScreen(gr)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Sub disableGraphControls()
        frmLT51View.btnHome.Visible = False
        frmLT51View.btnLeft.Visible = False
        frmLT51View.btnRight.Visible = False
        frmLT51View.btnEnd.Visible = False
        frmLT51View.btnCopyValues.Visible = False
        frmLT51View.lstGraphValues.Visible = False
    End Sub

    ''' <summary>
    ''' Unlike disableGraphControls, this leaves the visibility of lstGraphValues unchanged.
    ''' </summary>
    Private Sub enableGraphControls()
        frmLT51View.btnHome.Visible = True
        frmLT51View.btnLeft.Visible = True
        frmLT51View.btnRight.Visible = True
        frmLT51View.btnEnd.Visible = True
        frmLT51View.btnCopyValues.Visible = True
    End Sub

End Module
