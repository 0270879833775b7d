''' <summary>
''' Meant for a Using block. Construction shows the busy text and the wait cursor, and Dispose
''' puts back the text and cursor found at construction.
''' </summary>
Public Class StatusBusy
    Implements IDisposable
    Private _OldStatus As String
    Private _OldCursor As Cursor
    Private _StatusStripLabel As ToolStripStatusLabel

    Public Sub New(statusText As String, statusstriplabel As ToolStripStatusLabel)
        _StatusStripLabel = statusstriplabel
        _OldCursor = Cursor.Current
        Cursor.Current = Cursors.WaitCursor
        _OldStatus = _StatusStripLabel.Text
        _StatusStripLabel.Text = statusText
        ' Lets the label repaint before the caller's work blocks the UI thread. Other queued
        ' messages also run here.
        Application.DoEvents()
    End Sub

    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                _StatusStripLabel.Text = _OldStatus
                Cursor.Current = _OldCursor
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
