' Runs actions on one dedicated single-threaded-apartment thread while the calling thread blocks
' until each action ends. The constructor starts the worker, whose loop waits for either Run's
' start signal or Dispose's close signal. The action, and any exception it throws, pass between
' the two threads through shared fields, and the exception is rethrown on the caller's thread.
' Dispose signals close, then waits until the loop has exited.
Imports System.Threading

Public Class clsStaThread
    Implements IDisposable
    Private m_tThread As Thread
    Private m_aAction As Action
    Private m_eException As Exception
    Private m_areStartTask As AutoResetEvent = New AutoResetEvent(False)
    Private m_areTaskFinished As New AutoResetEvent(False)
    Private m_mreClose As New ManualResetEvent(False)
    Private m_mreClosed As New ManualResetEvent(False)
    Private m_blnDisposed As Boolean

    ''' <summary>Start the action on the STA thread and waits for it to finish.</summary>
    ''' <param name="aAction">Action or delegate to run in the STA thread</param>
    ''' <remarks>If the action throws an exception this method throws an exception too</remarks>
    Public Sub Run(aAction As Action)
        ' The action and its exception each live in a single field, so only one Run can be in
        ' progress at a time.
        m_aAction = aAction
        m_areStartTask.Set()
        m_areTaskFinished.WaitOne()
        If Me.m_eException IsNot Nothing Then Throw Me.m_eException
    End Sub

    Public Sub New()
        m_tThread = New Thread(AddressOf Me.ThreadProc)
        m_tThread.SetApartmentState(ApartmentState.STA)
        m_tThread.Name = "Background worker"
        m_tThread.Start()
    End Sub

    Private Sub ThreadProc(state As Object)
        Try
            Try
                Do
                    ' When both handles are signalled, WaitAny returns the lowest index, so a
                    ' pending start runs before a close.
                    Select Case WaitHandle.WaitAny(New WaitHandle() {m_areStartTask, m_mreClose})
                        Case 0
                            ' Cleared for each task so that Run never rethrows an earlier task's
                            ' exception.
                            Me.m_eException = Nothing
                            Try
                                Try
                                    m_aAction.Invoke()
                                Catch ex As Exception
                                    Me.m_eException = ex
                                End Try
                            Finally
                                ' Set in Finally so that Run's wait always ends once the action
                                ' has returned or thrown.
                                m_areTaskFinished.Set()
                            End Try
                        Case 1 'm_mreClose signalled
                            Exit Do
                    End Select
                Loop
            Catch ex As Exception
            End Try
        Finally
            ' Lets Dispose's wait return however the loop ends.
            Me.m_mreClosed.Set()
        End Try
    End Sub


    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.m_blnDisposed Then
            If disposing Then
                If Me.m_mreClose IsNot Nothing Then
                    Me.m_mreClose.Set()
                    If Me.m_mreClosed IsNot Nothing Then
                        Me.m_mreClosed.WaitOne()
                        Me.m_mreClosed.Dispose()
                        Me.m_mreClosed = Nothing
                    End If

                    Me.m_mreClose.Dispose()
                    Me.m_mreClose = Nothing
                End If
            End If

            Me.m_blnDisposed = True
        End If

    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
    End Sub
End Class
