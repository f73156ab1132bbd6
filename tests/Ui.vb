Imports System.Windows.Forms
Imports Xunit

''' <summary>What the window tests share.</summary>
Friend Module Ui

    ''' <summary>Runs the message loop until done() holds; fails after 20 seconds.</summary>
    Friend Sub PumpUntil(ByVal done As Func(Of Boolean))
        Dim clock As Stopwatch = Stopwatch.StartNew()
        Do Until done() OrElse clock.ElapsedMilliseconds > 20000
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Assert.True(done(), "timed out")
    End Sub

End Module
