Imports System

''' <summary>
''' Manages status display during lengthy operations
''' </summary>
Public Class StatusBusy
    Implements IDisposable

    ''' <summary>
    ''' Use in a Using block. The constructor shows busy text and a wait cursor, and Dispose
    ''' restores both.
    ''' </summary>
    Private _OldStatus As String
    Private _OldCursor As Cursor
    Private _Controller As ApplicationController

    ''' <summary>
    ''' Constructor for a status busy instance
    ''' </summary>
    ''' <param name="statusText">The status text</param>
    ''' <param name="controller">Reference to the application controller</param>
    ''' <remarks>
    ''' Sets the busy status with the controller text and a wait cursor,
    ''' and releases control to the form
    ''' </remarks>
    Public Sub New(ByVal statusText As String, ByVal controller As ApplicationController)
        _Controller = controller
        'save current cursor and change to wait cursor for busy state
        _OldCursor = Cursor.Current
        ' The prior cursor is saved first so Dispose can put it back.
        Cursor.Current = Cursors.WaitCursor
        'save current status bar text and change to busy text
        _OldStatus = _Controller.GetShellForm().MainStatusBar.Text
        _Controller.GetShellForm().MainStatusBar.Text = statusText

        'release control to form
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Disposes the object instance
    ''' </summary>
    ''' <remarks>
    ''' Restores shell status and cursor to the saved values
    ''' </remarks>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        ' A second Dispose call does nothing.
        If disposedValue = False Then
            If disposing Then
                'set status back to current text and cursor to current state
                _Controller.GetShellForm().MainStatusBar.Text = _OldStatus
                ' Restores the values saved at construction. Nested instances must therefore be
                ' disposed in reverse order, or the outer text is lost.
                Cursor.Current = _OldCursor
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean = False        ' To detect redundant calls
#End Region

End Class
