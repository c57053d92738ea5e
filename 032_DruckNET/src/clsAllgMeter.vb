Imports System.Security.Permissions

''' <summary>
''' Drives a frmAllgMeter progress form. AllgMeterStart must be called first, because it creates the
''' form that every other member uses; before that they fail on a null form. The update methods
''' advance the bar either by the stored step or to a rounded value. AllgMeterEnd fills the bar and
''' closes the form. m_nStepVal is shared by the update and end methods and is changed whenever a
''' nonzero step is passed in.
''' </summary>
Public Class clsAllgMeter
    Private m_nMinVal As Integer
    Private m_nMaxVal As Integer
    Private m_nStepVal As Integer

    ''' <summary>
    ''' Replaced on each AllgMeterStart, so a second start without AllgMeterEnd leaves the earlier
    ''' form open.
    ''' </summary>
    Private _frmAllgMeter As frmAllgMeter

    ReadOnly Property AllgMeter() As frmAllgMeter
        Get
            AllgMeter = _frmAllgMeter
        End Get
    End Property

    Sub AllgMeterStart(ByVal sFormCaption As String, _
                            ByVal sBeschriftung As String, _
                            ByVal nMinVal As Integer, _
                            ByVal nMaxVal As Integer, _
                            Optional ByVal bShowCancel As Boolean = True, _
                            Optional ByVal nStepVal As Integer = 5)
        _frmAllgMeter = New frmAllgMeter

        With _frmAllgMeter
            .cmdEnde.Visible = bShowCancel
            .Text = sFormCaption
            .lblAMText.Text = sBeschriftung
            m_nMinVal = nMinVal
            m_nMaxVal = nMaxVal
            m_nStepVal = nStepVal

            .PBar.Minimum = nMinVal
            .PBar.Maximum = nMaxVal
            .PBar.Step = m_nStepVal

            ' Show is modeless, so the caller keeps running while the form stays on top.
            .Show()
            .TopMost = True
        End With
    End Sub

    Function AllgMeterUpdateMitLabel(ByVal nStepVal As Integer, ByVal sBeschriftung As String, ByVal sCaption As String) As Boolean
        ' The Integer is converted to Boolean, so any nonzero step replaces the stored one.
        If nStepVal Then
            m_nStepVal = nStepVal
            _frmAllgMeter.PBar.Step = nStepVal
        End If

        With _frmAllgMeter
            .lblAMText.Text = sBeschriftung
            .Text = sCaption
            .PBar.PerformStep()
        End With

        ' The result is always True.
        AllgMeterUpdateMitLabel = True
    End Function


    Sub AllgMeterUpdate(Optional ByVal nStepVal As Integer = 0)
        If nStepVal <> 0 Then
            m_nStepVal = nStepVal
            _frmAllgMeter.PBar.Step = nStepVal
        End If
        ' PerformStep adds Step to Value and stops at Maximum.
        _frmAllgMeter.PBar.PerformStep()
    End Sub

    Sub AllgMeterUpdate2(Optional ByVal Value As Integer = 0)
        ' Moves the bar only once Value has grown by at least one step. With step 5 and bar at 0,
        ' Value 12 passes and sets the bar to 10, while Value 4 does nothing.
        If Value >= _frmAllgMeter.PBar.Value + m_nStepVal Then
            Try
                ' A result outside Minimum..Maximum, or a zero step, throws and is ignored here.
                _frmAllgMeter.PBar.Value = (Value \ m_nStepVal) * m_nStepVal
            Catch
            End Try
            ' Lets the form repaint while the caller's loop keeps running.
            System.Windows.Forms.Application.DoEvents()
        End If
    End Sub

    Sub SetSeite(ByVal sSeite As String)
        _frmAllgMeter.LabelSeite.Text = sSeite
    End Sub
    Function Percentage() As Integer
        Percentage = _frmAllgMeter.PBar.Value
    End Function

    Sub AllgMeterEnd()
        With _frmAllgMeter
            ' Lowering Maximum to the step size pulls Value down with it, and the following step
            ' then usually leaves the bar full just before it closes.
            .PBar.Maximum = m_nStepVal
            .PBar.PerformStep()
            .TopMost = False
            .Close()
        End With
    End Sub
End Class
