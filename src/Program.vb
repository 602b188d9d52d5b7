Module Program
    ''' <summary>
    ''' Opens the form whose number is the first argument (10, 11, 12, 16, 19, 20, 21 or 24), Form10 without one.
    ''' </summary>
    Sub Main(ByVal args As String())
        Select Case If(args.Length > 0, args(0), "10")
            Case "10" : Application.Run(New Form10())
            Case "11" : Application.Run(New Form11())
            Case "12" : Application.Run(New Form12())
            Case "16" : Application.Run(New Form16())
            Case "19" : Application.Run(New Form19())
            Case "20" : Application.Run(New Form20())
            Case "21" : Application.Run(New Form21())
            Case "24" : Application.Run(New Form24())
        End Select
    End Sub
End Module
