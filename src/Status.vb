Public Class Status

    '*****************************************************************************
    ' Status is a a display only form to document the progress of the Conversion
    ' of old databases to the new format.  It also allows the users to see that 
    ' something is actually going on
    '*****************************************************************************

    Public Sub SetPhase(ByVal Phase As String)
        lblPhase.Text = Phase
    End Sub

    Public Sub SetTask(ByVal Task As String)
        lblTask.Text = Task
    End Sub

    Public Sub InitializeBar(ByVal FileCount As Integer)
        Try
            ' Minimum is set before Maximum. A FileCount of 0 makes Value = 1 exceed Maximum, and
            ' only that range error is swallowed. Others are rethrown.
            ctlProgressBar.Minimum = 1
            ctlProgressBar.Maximum = FileCount
            ctlProgressBar.Step = 1
            ctlProgressBar.Value = 1

        Catch ex As ArgumentOutOfRangeException
            ' ignore - sometimes Minimum has already been reset to 1 by the .Value command
            If ctlProgressBar.Maximum <> 0 Then
                Throw ex
            End If
        End Try
    End Sub

    Public Sub Increment()
        ' Adds Step (1) to Value, and ProgressBar stops at Maximum.
        ctlProgressBar.PerformStep()
    End Sub
End Class
