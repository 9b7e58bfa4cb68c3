Imports System.Threading

''' <summary>
''' Lets the forms of a test run: pumps messages until a condition holds or the time is up.
''' </summary>
Module Pump
    Function Until(ByVal Condition As Func(Of Boolean), Optional ByVal Timeout As Integer = 10000) As Boolean
        Dim Watch = Diagnostics.Stopwatch.StartNew
        Do Until Condition()
            If Watch.ElapsedMilliseconds > Timeout Then Return False
            Application.DoEvents()
            Thread.Sleep(2)
        Loop
        Return True
    End Function

    Sub Wait(ByVal Milliseconds As Integer)
        Until(Function() False, Milliseconds)
    End Sub
End Module
