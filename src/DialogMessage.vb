' Builds DialogRq XML request strings for a terminal dialog (plain text, a two-choice selection,
' or an input box with two choices) and reads SelectionId and InputText back from a DialogRs
' reply. The methods are shared and keep no state. Display and choice texts pass through
' SecurityElement.Escape, while the integers are inserted as they are.
Imports System.Xml
Imports Velvero.MTMSTools

Public Class DialogMessage

    ''' <summary>
    ''' 生成xml数据，组成选项类型对话框
    ''' </summary>
    Public Shared Function DialogSelectList_YesNo(ByVal sDisplayText As String, ByVal iMTMSID As Integer, ByVal iYes As Integer, ByVal sYes As String, ByVal iNo As Integer, ByVal sNo As String) As String
        ' Only the first three slots are filled. String.Concat treats the remaining Nothing slots
        ' as empty strings.
        Dim sXml(4) As String

        ' Each piece leaves a Text attribute open, and the next piece starts with the closing
        ' quote. For example, iYes=1 and sYes="Yes" give <Selection Id="1" Text="Yes" />.
        sXml(0) = "<?xml version=""1.0"" encoding=""utf-8"" ?>" & vbCrLf & _
                     "<DialogRq>" & vbCrLf & _
                     "	<Data CmdType=""A"" EventId=""308051"" TerminalId=""" & iMTMSID & """ DisplayText=""" & Security.SecurityElement.Escape(sDisplayText) & """ Timeout=""60000"">" & vbCrLf & _
                     "		<Selection Id=""" & iYes & """ Text=""" & Security.SecurityElement.Escape(sYes)
        sXml(1) = """ />" & vbCrLf & _
                  "		<Selection Id=""" & iNo & """ Text=""" & Security.SecurityElement.Escape(sNo)
        sXml(2) = """ />" & vbCrLf & _
                  "	</Data>" & vbCrLf & _
                  "</DialogRq>"

        Return String.Concat(sXml)
    End Function

    Public Shared Function DialogInput_YesNo(ByVal sDisplayText As String, ByVal iLen As Integer, ByVal iMTMSID As Integer, ByVal iYes As Integer, ByVal sYes As String, ByVal iNo As Integer, ByVal sNo As String) As String
        ' This uses the same split as the selection dialog, with the Input element's Length value
        ' closed at the start of sXml(1).
        Dim sXml(4) As String

        sXml(0) = "<?xml version=""1.0"" encoding=""utf-8"" ?>" & vbCrLf & _
                     "<DialogRq>" & vbCrLf & _
                     "	<Data CmdType=""A"" EventId=""308051"" TerminalId=""" & iMTMSID & """ DisplayText=""" & Security.SecurityElement.Escape(sDisplayText) & """ Timeout=""60000"">" & vbCrLf & _
                     "		<Input Length=""" & iLen
        sXml(1) = """ />" & vbCrLf & _
                  "		<Selection Id=""" & iYes & """ Text=""" & Security.SecurityElement.Escape(sYes)
        sXml(2) = """ />" & vbCrLf & _
                  "		<Selection Id=""" & iNo & """ Text=""" & Security.SecurityElement.Escape(sNo)
        sXml(3) = """ />" & vbCrLf & _
                  "	</Data>" & vbCrLf & _
                  "</DialogRq>"

        Return String.Concat(sXml)
    End Function

    ''' <summary>
    ''' The Data element is written with no child elements, so the dialog carries only its display
    ''' text.
    ''' </summary>
    Public Shared Function DialogText(ByVal sDisplayText As String, ByVal iMTMSID As Integer) As String
        Dim sXml(1) As String

        sXml(0) = "<?xml version=""1.0"" encoding=""utf-8"" ?>" & vbCrLf & _
                     "<DialogRq>" & vbCrLf & _
                     "	<Data CmdType=""A"" EventId=""308051"" TerminalId=""" & iMTMSID & """ DisplayText=""" & Security.SecurityElement.Escape(sDisplayText) & """ Timeout=""60000"">" & vbCrLf

        sXml(1) = "	</Data>" & vbCrLf & _
                  "</DialogRq>"

        Return String.Concat(sXml)
    End Function

    ''' <summary>
    ''' The reply bytes are decoded to a string and parsed, so malformed XML throws from LoadXml. A
    ''' missing DialogRs root, Data child or SelectionId attribute yields 0, and CInt throws on a
    ''' non-numeric value.
    ''' </summary>
    Public Shared Function ReadSelectionId(ByVal sXml As Byte()) As Integer
        Dim oXmlDoc As New XmlDocument
        oXmlDoc.LoadXml(GeneralConvert.Bytes2String(sXml))

        Dim oNode As XmlNode
        oNode = oXmlDoc("DialogRs")

        If oNode IsNot Nothing Then
            oNode = oNode("Data")
        End If

        If oNode Is Nothing Then
            Return 0
        ElseIf oNode.Attributes("SelectionId") Is Nothing Then
            Return 0
        Else
            Return CInt(oNode.Attributes("SelectionId").Value)
        End If

    End Function

    Public Shared Function ReadInput(ByVal sXml As Byte(), ByRef sInput As String) As Integer
        Dim oXmlDoc As New XmlDocument
        oXmlDoc.LoadXml(GeneralConvert.Bytes2String(sXml))

        Dim oNode As XmlNode
        oNode = oXmlDoc("DialogRs")

        If oNode IsNot Nothing Then
            oNode = oNode("Data")
        End If

        ' When InputText is absent, the method returns 0 even if SelectionId is present, and
        ' sInput keeps whatever the caller passed in.
        If oNode Is Nothing OrElse oNode.Attributes("InputText") Is Nothing Then
            Return 0
        Else
            sInput = oNode.Attributes("InputText").Value
        End If

        If oNode Is Nothing Then
            Return 0
        ElseIf oNode.Attributes("SelectionId") Is Nothing Then
            Return 0
        Else
            Return CInt(oNode.Attributes("SelectionId").Value)
        End If
    End Function
End Class
