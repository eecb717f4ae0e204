' Usage: dotnet run --project example -- <display text> <terminal id> < reply.xml
Module Program

    ''' <summary>
    ''' A missing argument throws IndexOutOfRangeException, and CInt throws if the second argument
    ''' isn't a number.
    ''' </summary>
    Sub Main(ByVal args As String())
        Dim sDisplayText As String = args(0)
        Dim iMTMSID As Integer = CInt(args(1))

        Console.WriteLine(DialogMessage.DialogSelectList_YesNo(sDisplayText, iMTMSID, 1, "Yes", 2, "No"))
        Console.WriteLine(DialogMessage.DialogInput_YesNo(sDisplayText, 6, iMTMSID, 1, "Yes", 2, "No"))
        Console.WriteLine(DialogMessage.DialogText(sDisplayText, iMTMSID))

        ' Standard input is buffered whole into one byte array, so both readers below parse the
        ' same reply.
        Dim oReply As New IO.MemoryStream
        Console.OpenStandardInput().CopyTo(oReply)
        Dim bReply As Byte() = oReply.ToArray()

        Console.WriteLine("SelectionId: " & DialogMessage.ReadSelectionId(bReply))
        ' ReadInput fills sInput by reference only for a DialogRs reply; otherwise this empty
        ' value is kept.
        Dim sInput As String = ""
        Dim iSelectionId As Integer = DialogMessage.ReadInput(bReply, sInput)
        Console.WriteLine("InputText: " & sInput & ", SelectionId: " & iSelectionId)
    End Sub
End Module
