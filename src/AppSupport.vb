''' <summary>
''' Reads and writes user preferences kept as attributes on named nodes of the shared settings
''' document gAppSettingsXML. Each reader finds a node by tag and Name attribute through
''' XMLSupport.GetNodeByTagAttribValue, and falls back to a fixed default when no node matches. Each
''' writer repeats the same lookup and, only when the node exists, hands the document, node, new
''' attribute text and gAppSettingsFileName to XMLSupport.SaveAttribute. Writers never create nodes,
''' so a preference missing from the document keeps returning its default even after a save.
''' </summary>
Module AppSupport
    ''' <summary>
    ''' Name attribute values that pick out the Setting nodes for the status bar, the logo and the
    ''' root text.
    ''' </summary>
    Private Const SETTING_STATUS_BAR_NAME As String = "Status_Bar"
    Private Const SETTING_LOGO_NAME As String = "Logo"
    Private Const SETTING_ROOT_NAME As String = "RootText"

    Public Function WarningRequiredForPrompt(ByVal PromptName As String) As Boolean

        Dim WarnNode As Xml.XmlNode

        WarnNode = XMLSupport.GetNodeByTagAttribValue(gAppSettingsXML, "Prompt", "Name", PromptName)
        'If Setting not found default to being on
        If WarnNode Is Nothing Then
            Return True
        Else
            ' The attribute text goes through CBool, so a stored "0" gives False and any other
            ' number, such as "1" or "-1", gives True.
            Return CBool(WarnNode.Attributes.GetNamedItem("Warn").Value)
        End If


    End Function
    ''' <summary>
    ''' Stores the Integer as text in the Warn attribute, which WarningRequiredForPrompt reads back
    ''' through CBool, so 0 turns the warning off.
    ''' </summary>
    Public Sub SavePromptWarnSetting(ByVal PromptName As String, ByVal value As Integer)


        Dim warnNode As Xml.XmlNode
        warnNode = XMLSupport.GetNodeByTagAttribValue(gAppSettingsXML, "Prompt", "Name", PromptName)

        ' When no Prompt node has this name the call does nothing, and the reader keeps returning
        ' True.
        If Not warnNode Is Nothing Then
            XMLSupport.SaveAttribute(gAppSettingsXML, warnNode, "Warn", CStr(value), gAppSettingsFileName)
        End If


    End Sub
    Public Function ShowStatusBar() As Boolean

        Dim StatusBarNode As Xml.XmlNode

        StatusBarNode = XMLSupport.GetNodeByTagAttribValue(gAppSettingsXML, "Setting", "Name", SETTING_STATUS_BAR_NAME)
        'If Setting not found default to being on
        If StatusBarNode Is Nothing Then
            Return True
        Else
            Return CBool(StatusBarNode.Attributes.GetNamedItem("Show").Value)
        End If


    End Function
    Public Sub SaveStatusBarSetting(ByVal value As Integer)


        Dim StatusBarSettingNode As Xml.XmlNode
        StatusBarSettingNode = XMLSupport.GetNodeByTagAttribValue(gAppSettingsXML, "Setting", "Name", SETTING_STATUS_BAR_NAME)

        If Not StatusBarSettingNode Is Nothing Then
            XMLSupport.SaveAttribute(gAppSettingsXML, StatusBarSettingNode, "Show", CStr(value), gAppSettingsFileName)
        End If


    End Sub
    Public Function ShowLogo() As Boolean

        Dim LogoNode As Xml.XmlNode

        LogoNode = XMLSupport.GetNodeByTagAttribValue(gAppSettingsXML, "Setting", "Name", SETTING_LOGO_NAME)
        'If Setting not found default to being on
        If LogoNode Is Nothing Then
            Return True
        Else
            Return CBool(LogoNode.Attributes.GetNamedItem("Show").Value)
        End If


    End Function
    Public Sub SaveLogoSetting(ByVal value As Integer)


        Dim LogoSettingNode As Xml.XmlNode
        LogoSettingNode = XMLSupport.GetNodeByTagAttribValue(gAppSettingsXML, "Setting", "Name", SETTING_LOGO_NAME)

        If Not LogoSettingNode Is Nothing Then
            XMLSupport.SaveAttribute(gAppSettingsXML, LogoSettingNode, "Show", CStr(value), gAppSettingsFileName)
        End If


    End Sub
    Public Function GetRootText() As String

        Dim TextNode As Xml.XmlNode

        TextNode = XMLSupport.GetNodeByTagAttribValue(gAppSettingsXML, "Setting", "Name", SETTING_ROOT_NAME)
        'If Setting not found use the default text
        If TextNode Is Nothing Then
            Return "My Family Medical File"
        Else
            Return TextNode.Attributes.GetNamedItem("Text").Value
        End If


    End Function
    ''' <summary>
    ''' value is passed ByRef but only read here; it becomes the Text attribute unchanged.
    ''' </summary>
    Public Sub SaveRootText(ByRef value As String)


        Dim TextNode As Xml.XmlNode
        TextNode = XMLSupport.GetNodeByTagAttribValue(gAppSettingsXML, "Setting", "Name", SETTING_ROOT_NAME)

        If Not TextNode Is Nothing Then
            XMLSupport.SaveAttribute(gAppSettingsXML, TextNode, "Text", value, gAppSettingsFileName)
        End If


    End Sub
    ''' <summary>
    ''' Pairs with WriteDefaultValue, which can only overwrite Value on a Default node that already
    ''' exists for the same FieldName.
    ''' </summary>
    Public Function ReadDefaultValue(ByVal FieldName As String) As String

        Dim ValueNode As Xml.XmlNode

        ValueNode = XMLSupport.GetNodeByTagAttribValue(gAppSettingsXML, "Default", "Name", FieldName)
        'If Setting not found default to empty string
        If ValueNode Is Nothing Then
            Return ""
        Else
            Return ValueNode.Attributes.GetNamedItem("Value").Value
        End If


    End Function
    Public Sub WriteDefaultValue(ByVal FieldName As String, ByVal value As String)


        Dim DefaultValueNode As Xml.XmlNode
        DefaultValueNode = XMLSupport.GetNodeByTagAttribValue(gAppSettingsXML, "Default", "Name", FieldName)

        If Not DefaultValueNode Is Nothing Then
            XMLSupport.SaveAttribute(gAppSettingsXML, DefaultValueNode, "Value", value, gAppSettingsFileName)
        End If


    End Sub
End Module
