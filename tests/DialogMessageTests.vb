''' <summary>
''' Tests DialogMessage by parsing the XML of each request builder and reading its attributes back,
''' and by feeding UTF-8 replies to its readers. ReadData checks the DialogRq/Data element,
''' TerminalId 12 and the display text for every builder test. AssertSelections then checks the two
''' Selection children in order. The reader tests cover a DialogRs reply, another root that yields
''' zero and leaves the input argument as it was, and truncated XML that must raise XmlException.
''' </summary>
Public Class DialogMessageTests

    ' Texts with the characters that XML must escape in an attribute value.
    Private Const sText As String = "Pay ""now"" & <go>?"
    ''' <summary>
    ''' This text also carries &amp; and &lt;, so the Selection Text attribute is checked through
    ''' escaping as well.
    ''' </summary>
    Private Const sYes As String = "Yes & <ok>"

    ' Parses a request and returns its Data element after checking TerminalId and DisplayText.
    Private Shared Function ReadData(ByVal sXml As String) As XmlNode
        Dim oXmlDoc As New XmlDocument
        oXmlDoc.LoadXml(sXml)
        ' If the root isn't DialogRq, the indexer returns Nothing and the next line fails with
        ' NullReferenceException rather than an assertion.
        Dim oData As XmlNode = oXmlDoc("DialogRq")("Data")
        Assert.Equal("12", oData.Attributes("TerminalId").Value)
        Assert.Equal(sText, oData.Attributes("DisplayText").Value)
        Return oData
    End Function

    Private Shared Sub AssertSelections(ByVal oData As XmlNode)
        ' The XPath is relative to Data, so only direct Selection children count; the Input
        ' element is not counted.
        Dim oSelections As XmlNodeList = oData.SelectNodes("Selection")
        Assert.Equal(2, oSelections.Count)
        Assert.Equal("1", oSelections(0).Attributes("Id").Value)
        Assert.Equal(sYes, oSelections(0).Attributes("Text").Value)
        Assert.Equal("2", oSelections(1).Attributes("Id").Value)
        Assert.Equal("No", oSelections(1).Attributes("Text").Value)
    End Sub

    <Fact>
    Public Sub DialogSelectList_YesNo_BuildsTwoSelections()
        AssertSelections(ReadData(DialogMessage.DialogSelectList_YesNo(sText, 12, 1, sYes, 2, "No")))
    End Sub

    <Fact>
    Public Sub DialogInput_YesNo_BuildsInputBeforeSelections()
        Dim oData As XmlNode = ReadData(DialogMessage.DialogInput_YesNo(sText, 6, 12, 1, sYes, 2, "No"))
        ' FirstChild is checked, so Input must come before the selections, not merely exist.
        Assert.Equal("Input", oData.FirstChild.Name)
        Assert.Equal("6", oData.FirstChild.Attributes("Length").Value)
        AssertSelections(oData)
    End Sub

    <Fact>
    Public Sub DialogText_BuildsTextOnly()
        Assert.False(ReadData(DialogMessage.DialogText(sText, 12)).HasChildNodes)
    End Sub

    <Fact>
    Public Sub ReadSelectionId_ReadsReply()
        Dim bReply As Byte() = Encoding.UTF8.GetBytes("<DialogRs><Data SelectionId=""2"" /></DialogRs>")
        Assert.Equal(2, DialogMessage.ReadSelectionId(bReply))
    End Sub

    <Fact>
    Public Sub ReadInput_ReadsUtf8InputAndSelection()
        ' Non-ASCII text proves the bytes are decoded as UTF-8 before parsing.
        Dim bReply As Byte() = Encoding.UTF8.GetBytes("<DialogRs><Data InputText=""确认 ü"" SelectionId=""1"" /></DialogRs>")
        Dim sInput As String = ""
        Assert.Equal(1, DialogMessage.ReadInput(bReply, sInput))
        Assert.Equal("确认 ü", sInput)
    End Sub

    <Fact>
    Public Sub OtherRoot_GivesZero()
        Dim bReply As Byte() = Encoding.UTF8.GetBytes("<DialogRq><Data InputText=""x"" SelectionId=""2"" /></DialogRq>")
        Dim sInput As String = "kept"
        Assert.Equal(0, DialogMessage.ReadSelectionId(bReply))
        Assert.Equal(0, DialogMessage.ReadInput(bReply, sInput))
        Assert.Equal("kept", sInput)
    End Sub

    <Fact>
    Public Sub MalformedReply_Throws()
        Dim bReply As Byte() = Encoding.UTF8.GetBytes("<DialogRs><Data SelectionId=""2"">")
        Assert.Throws(Of XmlException)(Function() DialogMessage.ReadSelectionId(bReply))
        Assert.Throws(Of XmlException)(Function() DialogMessage.ReadInput(bReply, ""))
    End Sub
End Class
