''' <summary>
''' Thin wrapper that lets callers drive ProgressBar1: set its maximum, advance it by its step or by
''' a given amount, or jump straight to full.
''' </summary>
Public Class frmProgress

    Public Sub PerformStep()
        ProgressBar1.PerformStep()
    End Sub

    Public Sub Complete()
        ProgressBar1.Value = ProgressBar1.Maximum
    End Sub

    Public WriteOnly Property Increment() As Integer
        Set(ByVal value As Integer)
            ProgressBar1.Increment(value)
        End Set
    End Property

    Public WriteOnly Property SetMaximum() As Integer
        Set(ByVal value As Integer)
            ProgressBar1.Maximum = value
        End Set
    End Property

End Class
