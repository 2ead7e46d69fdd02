Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.ProgId("Status_NET.Status")>
Public Class Status

    'Purpose: Issues Status events at a regular interval.

    Private dTime As Double 'Time of last event
    Public Delay As Double 'Time delay
    Public Enabled As Boolean

    'The Status Change event
    Public Event Progress(ByVal PercentComplete As Integer)
    Public Event EscKeyPressed(ByRef Cancel As Boolean)
    Public Event StatusPhase(ByVal strCode As String)

    Public Sub Listen()
        Teller = Me
    End Sub

    Public Sub SendEvents(ByVal PercentComplete As Integer, Optional ByVal CheckTimer As Boolean = True)

        '1) Check for esc key
        '2) Raise events if delay time has expired

        If Enabled Then
            ' CheckTimer False raises Progress at once, ignoring Delay.
            If ((Microsoft.VisualBasic.Timer - dTime >= Delay Or Microsoft.VisualBasic.Timer < dTime - Delay) And CheckTimer) Or Not CheckTimer Then
                RaiseEvent Progress(PercentComplete)
                ' Lets the form handle the Escape key and repaint while the job runs on this
                ' thread.
                System.Windows.Forms.Application.DoEvents()
                If EscKey Then
                    Dim Cancel As Boolean
                    RaiseEvent EscKeyPressed(Cancel)
                    If Cancel Then
                        ' Reports completion to listeners before the job is marked aborted.
                        RaiseEvent Progress(100)
                        AbortProc = True
                    End If
                End If
                ' The next event needs Timer to pass dTime by Delay again, so with Delay 0.5 the
                ' gap is about 1 second.
                dTime = Microsoft.VisualBasic.Timer + Delay
            End If
        End If
    End Sub

    Public Sub SendPhase(ByVal strCode As String)
        If Enabled Then RaiseEvent StatusPhase(strCode)
    End Sub


    Private Sub Init()

        Delay = 0.5 'Minimum time between Progress events
        Enabled = True
        SendPhase("IDLE")

    End Sub
    Public Sub New()
        MyBase.New()
        Init()
    End Sub
End Class
