''' <summary>The progress form's public calls move its bar.</summary>
Public Class ProgressTests

    <Fact>
    Public Sub StepsAndIncrementsMoveTheBarUpToTheMaximum()
        Using f As New frmProgress()
            f.SetMaximum = 10
            f.PerformStep()
            Assert.Equal(1, f.ProgressBar1.Value)
            f.Increment = 3
            Assert.Equal(4, f.ProgressBar1.Value)
            ' The Increment setter adds to the bar, and the bar stops at its maximum: 4 plus 20
            ' gives 10, not 24. After Complete, a further step leaves it at 50.
            f.Increment = 20
            Assert.Equal(10, f.ProgressBar1.Value)

            f.SetMaximum = 50
            f.Complete()
            Assert.Equal(50, f.ProgressBar1.Value)
            f.PerformStep()
            Assert.Equal(50, f.ProgressBar1.Value)
        End Using
    End Sub

End Class
