' Pumps the window messages of the calling thread until the condition holds or thirty seconds pass.
Module Wait
    Function Until(condition As Func(Of Boolean)) As Boolean
        Dim deadline = Now.AddSeconds(30)
        While Not condition()
            If Now > deadline Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return True
    End Function
End Module
