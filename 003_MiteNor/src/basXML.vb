' Reads and writes XML settings and message files, addressing an element by a root name plus up to
' ten nested element names. Every call loads its file fresh and the writers save the whole
' document back, so the module keeps no state and one call's edits are visible to the next read.
' Most readers build an absolute XPath that stops at the first empty name, and
' PF_GETXMLSELECTNODES is the lookup beneath the message-box readers and the inner-text reader.
' PF_GETXMLSTRING and PF_SETXMLSTRING use LINQ to XML instead and pick their depth from the
' deepest non-empty name. Failures are mostly shown in a message box listing every argument and
' turned into Nothing, an empty string, 0 or MsgBoxResult.No. For the file named by
' PD_SYSTEM_SETTING.sSettingXML, a missing System_Setting entry read through PF_GETXMLSTRING gets
' a default, which is written back through PF_SETXMLSTRING so the entry exists afterwards.
Imports System.Xml

Module basXML

    ''' <summary>
    ''' Holder for one message box read by PF_GETXMLMSGBOX: the text of the Title and Text children
    ''' and the Style child converted to MsgBoxStyle. The default value has both strings Nothing and
    ''' style 0 (OkOnly), and a caller sees that default for any child the XML lacks and for the
    ''' whole result after a failure.
    ''' </summary>
    Structure PD_XML_MSGBOX_TYPE
        Dim sMSGTITLE As String
        Dim sMSGTEXT As String
        Dim sMSGSTYLE As MsgBoxStyle

    End Structure

    ''' <summary>
    ''' File names passed as lpFileName. Each function opens the file by that name on every call, so
    ''' nothing read earlier is reused and a write made by PF_SETXMLSTRING or
    ''' PS_DELXMLSELECTNODELIST is seen by the next read.
    ''' </summary>
    Public Const CN_XML_ERRMESSAGE As String = "TorbenorErr.xml"
    ''' <summary>
    ''' Root element names, passed as lpRootName. The XPath-based functions put this name first
    ''' after a leading slash, so it must match the document element exactly, including case, or the
    ''' path matches nothing.
    ''' </summary>
    Public Const CN_XML_ERRMESSAGEROOT As String = "ErrMessage"
    Public Const CN_XML_DSPMESSAGE As String = "TorbenorSetting.xml"
    Public Const CN_XML_RUNMESSAGE As String = "TorbenorRun.xml"
    Public Const CN_XML_MENULIST As String = "TorbenorMenu.xml"
    Public Const CN_XML_DSPMESSAGEROOT As String = "DspMessage"
    ''' <summary>
    ''' Element names that can be passed as path steps. CN_XML_ELEMENT_TEXT and
    ''' CN_XML_ELEMENT_CONTROLSTYLE are the child names matched by the two message-box readers, and
    ''' CN_XML_ELEMENT_NAME is the item that lets the Font branch of PF_SETXMLSTRING create a whole
    ''' group.
    ''' </summary>
    Public Const CN_XML_ELEMENT_FORM As String = "Form"
    Public Const CN_XML_ELEMENT_FONT As String = "Font"
    Public Const CN_XML_ELEMENT_SIZE As String = "Size"
    Public Const CN_XML_ELEMENT_COUNT As String = "Count"
    Public Const CN_XML_ELEMENT_DATAGRIDVIEW As String = "DataGridView"
    Public Const CN_XML_ELEMENT_LISTVIEW As String = "ListView"
    Public Const CN_XML_ELEMENT_DATAFIELD As String = "Field"
    Public Const CN_XML_ELEMENT_SOURCE As String = "Source"
    Public Const CN_XML_ELEMENT_CONTROL As String = "Control"
    Public Const CN_XML_ELEMENT_CONTROLSTYLE As String = "Style"

    ''' <summary>
    ''' Control type names, usable as path steps like the element names above.
    ''' </summary>
    Public Const CN_XML_ELEMENT_CONTROLTEXTBOX As String = "TextBox"
    Public Const CN_XML_ELEMENT_CONTROLLABEL As String = "Label"
    Public Const CN_XML_ELEMENT_CONTROLCOMBOBOX As String = "ComboBox"
    Public Const CN_XML_ELEMENT_COMBOBOXLIST As String = "ComboBoxList"
    Public Const CN_XML_ELEMENT_CONTROLCHECKBOX As String = "CheckBox"
    Public Const CN_XML_ELEMENT_CONTROLBUTTON As String = "Button"
    Public Const CN_XML_ELEMENT_CONTROLGROUPBOX As String = "GroupBox"
    Public Const CN_XML_ELEMENT_CONTROLRADIOBUTTON As String = "RadioButton"

    ''' <summary>
    ''' Further element names for path steps. Matching is by exact, case-sensitive name in every
    ''' lookup here, so a step must be spelled as in the file.
    ''' </summary>
    Public Const CN_XML_ELEMENT_FUNCTION As String = "Function"
    Public Const CN_XML_ELEMENT_STATUSTEXT As String = "StatusText"
    Public Const CN_XML_ELEMENT_POPMENU As String = "PopMenu"
    Public Const CN_XML_ELEMENT_ITEM As String = "Item"
    Public Const CN_XML_ELEMENT_DROPDOWN As String = "DropDownItem"
    Public Const CN_XML_ELEMENT_INDEX As String = "Index"
    Public Const CN_XML_ELEMENT_NAME As String = "Name"
    Public Const CN_XML_ELEMENT_TEXT As String = "Text"
    Public Const CN_XML_ELEMENT_LOCATIONBASIS As String = "Basis"
    Public Const CN_XML_ELEMENT_DIGIT As String = "Digit"
    Public Const CN_XML_ELEMENT_LOCATIONTOP As String = "Top"
    Public Const CN_XML_ELEMENT_LOCATIONLEFT As String = "Left"
    Public Const CN_XML_ELEMENT_ALIGNMENT As String = "Alignment"
    Public Const CN_XML_ELEMENT_FORMAT As String = "Format"
    Public Const CN_XML_ELEMENT_MAPPING As String = "Mapping"
    Public Const CN_XML_ELEMENT_TOOLTIP As String = "ToolTip"
    Public Const CN_XML_ELEMENT_READONLY As String = "ReadOnly"
    Public Const CN_XML_ELEMENT_KEYCODE As String = "KeyCode"
    Public Const CN_XML_ELEMENT_INPUT As String = "Input"
    Public Const CN_XML_ELEMENT_TYPE As String = "Type"

    ''' <summary>
    ''' Element names for run and message entries, also usable as path steps.
    ''' </summary>
    Public Const CN_XML_ELEMENT_ICON As String = "Icon"
    Public Const CN_XML_ELEMENT_RUN As String = "Run"
    Public Const CN_XML_ELEMENT_MSGBOX As String = "MsgBox"
    Public Const CN_XML_ELEMENT_MESSAGE As String = "Message"
    Public Const CN_XML_ELEMENT_TARGET As String = "Target"

    ''' <summary>
    '''     メッセージボックスの内容を戻す
    ''' </summary>
    Public Function PF_GETXMLMSGBOX(ByVal lpFileName As String _
                                        , ByVal lpRootName As String _
                                        , ByVal lpNestName1 As String _
                                        , Optional ByVal lpNestName2 As String = Nothing _
                                        , Optional ByVal lpNestName3 As String = Nothing _
                                        , Optional ByVal lpNestName4 As String = Nothing _
                                        , Optional ByVal lpNestName5 As String = Nothing _
                                        , Optional ByVal lpNestName6 As String = Nothing _
                                        , Optional ByVal lpNestName7 As String = Nothing _
                                        , Optional ByVal lpNestName8 As String = Nothing _
                                        , Optional ByVal lpNestName9 As String = Nothing _
                                        , Optional ByVal lpNestName10 As String = Nothing _
                                        ) As PD_XML_MSGBOX_TYPE

        ' Any error below jumps to the handler, including a Nothing node from the lookup or a
        ' Style text that cannot convert. A successful run returns before the label and never
        ' reaches it.
        On Error GoTo Err_PF_GETXMLSTRING

        ' The struct starts with Nothing strings and style 0; any child missing from the XML
        ' leaves its field at that value.
        Dim oXmlMsgbox As PD_XML_MSGBOX_TYPE = Nothing
        oXmlMsgbox = New PD_XML_MSGBOX_TYPE

        Dim oXmlNode As XmlNode = Nothing

        ' Locates one element by absolute XPath; for example root "ErrMessage" and name "E01" give
        ' "/ErrMessage/E01". If the file or path fails, the lookup shows its own error box and
        ' returns Nothing. ChildNodes below then fails, so this handler shows a second box.
        oXmlNode = PF_GETXMLSELECTNODES(lpFileName, lpRootName, lpNestName1, _
                                        lpNestName2, lpNestName3, lpNestName4, lpNestName5, _
                                        lpNestName6, lpNestName7, lpNestName8, lpNestName9, _
                                        lpNestName10)

        ' Only the direct children of the located element are scanned, matched by exact name;
        ' others are ignored. If a name repeats, each match overwrites the field, so the last one
        ' wins.
        For j As Integer = 0 To oXmlNode.ChildNodes.Count - 1 Step 1
            Select Case oXmlNode.ChildNodes(j).Name
                Case "Title"
                    oXmlMsgbox.sMSGTITLE = oXmlNode.ChildNodes(j).InnerText

                Case CN_XML_ELEMENT_TEXT
                    oXmlMsgbox.sMSGTEXT = oXmlNode.ChildNodes(j).InnerText

                Case CN_XML_ELEMENT_CONTROLSTYLE
                    ' CType from String to the enum goes through a numeric conversion. Style must
                    ' therefore hold a number such as "36" (Question 32 plus YesNo 4); a word such
                    ' as "YesNo" raises an error and ends in the handler.
                    oXmlMsgbox.sMSGSTYLE = CType(oXmlNode.ChildNodes(j).InnerText, MsgBoxStyle)
            End Select
        Next

        Return oXmlMsgbox

Err_PF_GETXMLSTRING:

        ' The box lists every argument so the failing path can be read off; arguments left as
        ' Nothing appear as empty text.
        MsgBox("下記設定取得エラー" & vbCrLf _
            & "lpFileName = " & lpFileName & vbCrLf _
            & "lpRootName = " & lpRootName & vbCrLf _
            & "lpNestName1 = " & lpNestName1 & vbCrLf _
            & "lpNestName2 = " & lpNestName2 & vbCrLf _
            & "lpNestName3 = " & lpNestName3 & vbCrLf _
            & "lpNestName4 = " & lpNestName4 & vbCrLf _
            & "lpNestName5 = " & lpNestName5 & vbCrLf _
            & "lpNestName6 = " & lpNestName6 & vbCrLf _
            & "lpNestName7 = " & lpNestName7 & vbCrLf _
            & "lpNestName8 = " & lpNestName8 & vbCrLf _
            & "lpNestName9 = " & lpNestName9 & vbCrLf _
            & "lpNestName10 = " & lpNestName10, vbCritical, _
            PD_APPTITLE & " PF_GETXMLSTRING")

        ' Resets the Err object before returning the fallback, so the error does not stay set for
        ' the caller.
        Err.Clear()

        ' Returning Nothing from a function typed as a Structure gives that structure's default
        ' value. The caller therefore gets empty title and text and style 0, not a null reference.
        Return Nothing

    End Function

    ''' <summary>
    '''     メッセージボックスの表示
    ''' </summary>
    Public Function PF_XMLMSGBOX(ByVal lpFileName As String _
                                        , ByVal lpRootName As String _
                                        , ByVal lpNestName1 As String _
                                        , Optional ByVal lpNestName2 As String = Nothing _
                                        , Optional ByVal lpNestName3 As String = Nothing _
                                        , Optional ByVal lpNestName4 As String = Nothing _
                                        , Optional ByVal lpNestName5 As String = Nothing _
                                        , Optional ByVal lpNestName6 As String = Nothing _
                                        , Optional ByVal lpNestName7 As String = Nothing _
                                        , Optional ByVal lpNestName8 As String = Nothing _
                                        , Optional ByVal lpNestName9 As String = Nothing _
                                        , Optional ByVal lpNestName10 As String = Nothing _
                                        ) As MsgBoxResult

        ' Uses the same lookup and child matching as PF_GETXMLMSGBOX, but the box is shown here
        ' and the user's choice is returned. An error in the lookup, the scan or the conversion
        ' goes to the handler.
        On Error GoTo Err_PF_GETXMLSTRING

        Dim oTextValue As String = Nothing
        Dim oTitleValue As String = Nothing
        ' Style falls back to OkOnly when there is no Style child; text and title stay Nothing
        ' when their children are missing.
        Dim oStyleValue As MsgBoxStyle = MsgBoxStyle.OkOnly

        Dim oXmlNode As XmlNode = Nothing

        oXmlNode = PF_GETXMLSELECTNODES(lpFileName, lpRootName, lpNestName1, _
                                        lpNestName2, lpNestName3, lpNestName4, lpNestName5, _
                                        lpNestName6, lpNestName7, lpNestName8, lpNestName9, _
                                        lpNestName10)

        For j As Integer = 0 To oXmlNode.ChildNodes.Count - 1 Step 1
            Select Case oXmlNode.ChildNodes(j).Name
                Case "Title"
                    oTitleValue = oXmlNode.ChildNodes(j).InnerText

                Case CN_XML_ELEMENT_TEXT
                    oTextValue = oXmlNode.ChildNodes(j).InnerText

                Case CN_XML_ELEMENT_CONTROLSTYLE
                    oStyleValue = CType(oXmlNode.ChildNodes(j).InnerText, MsgBoxStyle)
            End Select
        Next

        ' The user's choice is passed back directly; for example, with Style "4" (YesNo), clicking
        ' Yes returns MsgBoxResult.Yes.
        Return MsgBox(oTextValue, oStyleValue, oTitleValue)

Err_PF_GETXMLSTRING:

        ' Reports that the message definition could not be read, asks for the XML file to be
        ' checked and lists every argument.
        MsgBox("メッセージボックス内容の取得に失敗しました。" & vbCrLf _
               & "lpFileNameにあるXMLファイルの確認をお願いいたします。" & vbCrLf _
               & "lpFileName = " & lpFileName & vbCrLf _
               & "lpRootName = " & lpRootName & vbCrLf _
               & "lpNestName1 = " & lpNestName1 & vbCrLf _
               & "lpNestName2 = " & lpNestName2 & vbCrLf _
               & "lpNestName3 = " & lpNestName3 & vbCrLf _
               & "lpNestName4 = " & lpNestName4 & vbCrLf _
               & "lpNestName5 = " & lpNestName5 & vbCrLf _
               & "lpNestName6 = " & lpNestName6 & vbCrLf _
               & "lpNestName7 = " & lpNestName7 & vbCrLf _
               & "lpNestName8 = " & lpNestName8 & vbCrLf _
               & "lpNestName9 = " & lpNestName9 & vbCrLf _
               & "lpNestName10 = " & lpNestName10 _
               , vbInformation, PD_APPTITLE & " PF_XMLMSGBOX")

        Err.Clear()

        ' On any failure the caller receives No, so a Yes/No question read from a broken file
        ' counts as declined, not accepted.
        Return MsgBoxResult.No

    End Function

    ''' <summary>
    '''   XMLドキュメントより要素を検索する
    ''' </summary>
    ''' <overloads>
    '''   XMLドキュメントより要素を検索する
    ''' </overloads>
    ''' <param name="lpFileName">   [In]XMLファイル名 </param>
    ''' <param name="lpRootName">   [In]XML親要素名 </param>
    ''' <param name="lpNestName1">   [In]XML子要素名 </param>
    ''' <param name="lpNestName2">   [In]XML子要素名 </param>
    ''' <param name="lpNestName3">   [In]XML子要素名 </param>
    ''' <returns> 取得された値 </returns>
    Public Function PF_GETXMLSTRING(ByVal lpFileName As String _
                                        , ByVal lpRootName As String _
                                        , ByVal lpNestName1 As String _
                                        , Optional ByVal lpNestName2 As String = Nothing _
                                        , Optional ByVal lpNestName3 As String = Nothing _
                                        , Optional ByVal lpNestName4 As String = Nothing _
                                        , Optional ByVal lpNestName5 As String = Nothing _
                                        , Optional ByVal lpNestName6 As String = Nothing _
                                        , Optional ByVal lpNestName7 As String = Nothing _
                                        , Optional ByVal lpNestName8 As String = Nothing _
                                        , Optional ByVal lpNestName9 As String = Nothing _
                                        , Optional ByVal lpNestName10 As String = Nothing _
                                        ) As String

        ' Errors from loading, from a missing element in the chain or from reading Value all jump
        ' to the handler. The handler supplies defaults for known settings of the settings file.
        On Error GoTo Err_PF_GETXMLSTRING

        ' The file is loaded with LINQ to XML on every call; nothing is kept between calls.
        Dim oXmlDoc As XDocument = XDocument.Load(lpFileName)

        ' The deepest non-empty name picks the branch, and in VB a Nothing argument compares equal
        ' to "", so both count as absent. Unlike the XPath builders below, this chain does not
        ' stop at a gap, so names should be filled from lpNestName1 on without gaps.
        If lpNestName10 <> Nothing Then                                 'NestName10ある場合
            ' Element returns Nothing when no child has the name, so the next Element or Value
            ' call raises a null reference, which goes to the handler. At each level only the
            ' first element with the name is followed.
            Return oXmlDoc.Element(lpRootName).Element(lpNestName1).Element(lpNestName2) _
            .Element(lpNestName3).Element(lpNestName4).Element(lpNestName5) _
            .Element(lpNestName6).Element(lpNestName7).Element(lpNestName8) _
            .Element(lpNestName9).Element(lpNestName10).Value
        ElseIf lpNestName9 <> Nothing Then                              'NestName9ある場合
            Return oXmlDoc.Element(lpRootName).Element(lpNestName1).Element(lpNestName2) _
            .Element(lpNestName3).Element(lpNestName4).Element(lpNestName5) _
            .Element(lpNestName6).Element(lpNestName7).Element(lpNestName8) _
            .Element(lpNestName9).Value
        ElseIf lpNestName8 <> Nothing Then                              'NestName8ある場合
            Return oXmlDoc.Element(lpRootName).Element(lpNestName1).Element(lpNestName2) _
            .Element(lpNestName3).Element(lpNestName4).Element(lpNestName5) _
            .Element(lpNestName6).Element(lpNestName7).Element(lpNestName8).Value
        ElseIf lpNestName7 <> Nothing Then                              'NestName7ある場合
            Return oXmlDoc.Element(lpRootName).Element(lpNestName1).Element(lpNestName2) _
            .Element(lpNestName3).Element(lpNestName4).Element(lpNestName5) _
            .Element(lpNestName6).Element(lpNestName7).Value
        ElseIf lpNestName6 <> Nothing Then                              'NestName6ある場合
            Return oXmlDoc.Element(lpRootName).Element(lpNestName1).Element(lpNestName2) _
            .Element(lpNestName3).Element(lpNestName4).Element(lpNestName5) _
            .Element(lpNestName6).Value
        ElseIf lpNestName5 <> Nothing Then                              'NestName5ある場合
            Return oXmlDoc.Element(lpRootName).Element(lpNestName1).Element(lpNestName2) _
            .Element(lpNestName3).Element(lpNestName4).Element(lpNestName5).Value
        ElseIf lpNestName4 <> Nothing Then                              'NestName4ある場合
            Return oXmlDoc.Element(lpRootName).Element(lpNestName1).Element(lpNestName2) _
            .Element(lpNestName3).Element(lpNestName4).Value
        ElseIf lpNestName3 <> Nothing Then                              'NestName3ある場合
            Return oXmlDoc.Element(lpRootName).Element(lpNestName1).Element(lpNestName2) _
            .Element(lpNestName3).Value
        ElseIf lpNestName2 <> Nothing Then                              'NestName2ある場合
            Return oXmlDoc.Element(lpRootName).Element(lpNestName1) _
            .Element(lpNestName2).Value
        Else
            ' Value is all descendant text joined together; for example,
            ' <PreviewMenu>ON</PreviewMenu> gives "ON". An element that exists but is empty
            ' returns "" and never reaches the handler.
            Return oXmlDoc.Element(lpRootName).Element(lpNestName1).Value
        End If

Err_PF_GETXMLSTRING:

        ' The handler keys only on file, root and first name. For example, reading
        ' System_Setting/PreviewMenu from the settings file gives the settings file name followed
        ' by ":System_Setting:PreviewMenu". A call for another file falls to the final Else.
        Dim sStrKey As String = lpFileName & ":" & lpRootName & ":" & lpNestName1

        ' The branches are tested top to bottom and the first match wins. Each key that a branch
        ' below writes back also appears in the creatable list in PF_SETXMLSTRING's Catch, so that
        ' write adds the missing element and the next read finds it.
        If sStrKey = PD_SYSTEM_SETTING.sSettingXML & ":System_Setting:MenuColor" Then
            'メニューカラー設定がない場合、最後のフラグにする
            Err.Clear()

            ' Returned without writing anything back, so the entry stays missing in the file and
            ' each later read comes through this branch again.
            Return "-986896"

        ElseIf sStrKey = PD_SYSTEM_SETTING.sSettingXML & ":System_Setting:PreviewMenu" _
           Or sStrKey = PD_SYSTEM_SETTING.sSettingXML & ":System_Setting:SaveComplet" _
           Or sStrKey = PD_SYSTEM_SETTING.sSettingXML & ":System_Setting:AppEnd" _
           Then

            'プレビュー画面表示
            Call PF_SETXMLSTRING("ON", PD_SYSTEM_SETTING.sSettingXML, "System_Setting", lpNestName1)

            Err.Clear()

            ' The returned default matches what was just written, so this read and later reads of
            ' the file agree.
            Return "ON"

        ElseIf sStrKey = PD_SYSTEM_SETTING.sSettingXML & ":System_Setting:BlankLine" _
               Or sStrKey = PD_SYSTEM_SETTING.sSettingXML & ":System_Setting:WindowMax" Then

            Err.Clear()

            ' Defaults to "OFF", written back so later reads find the element.
            Call PF_SETXMLSTRING("OFF", PD_SYSTEM_SETTING.sSettingXML, "System_Setting", lpNestName1)

            Return "OFF"

        ElseIf sStrKey = PD_SYSTEM_SETTING.sSettingXML & ":System_Setting:BlankLine" _
               Or sStrKey = PD_SYSTEM_SETTING.sSettingXML & ":System_Setting:MainMenu" _
               Or sStrKey = PD_SYSTEM_SETTING.sSettingXML & ":System_Setting:MenuWidth" _
               Or sStrKey = PD_SYSTEM_SETTING.sSettingXML & ":System_Setting:MenuHeight" Then

            Err.Clear()

            ' Numeric settings default to "0", stored as element text like every other value.
            Call PF_SETXMLSTRING("0", PD_SYSTEM_SETTING.sSettingXML, "System_Setting", lpNestName1)

            Return "0"

        ElseIf sStrKey = PD_SYSTEM_SETTING.sSettingXML & ":System_Setting:UpdateCheck" _
            Or sStrKey = PD_SYSTEM_SETTING.sSettingXML & ":System_Setting:PsetNocheck" _
            Or sStrKey = PD_SYSTEM_SETTING.sSettingXML & ":System_Setting:YbcodeCheck" _
            Or sStrKey = PD_SYSTEM_SETTING.sSettingXML & ":System_Setting:PsetNoCopy" Then

            Err.Clear()

            ' Another group whose default is "OFF", written back the same way as the group above.
            Call PF_SETXMLSTRING("OFF", PD_SYSTEM_SETTING.sSettingXML, "System_Setting", lpNestName1)

            Return "OFF"

        ElseIf sStrKey = PD_SYSTEM_SETTING.sSettingXML & ":System_Setting:UpdateNext" _
            Or sStrKey = PD_SYSTEM_SETTING.sSettingXML & ":System_Setting:YbcodeNext" Then

            Err.Clear()

            ' UpdateNext and YbcodeNext default to an empty string, which PF_SETXMLSTRING stores
            ' as an empty element. Later reads then return "" through the normal path.
            Call PF_SETXMLSTRING("", PD_SYSTEM_SETTING.sSettingXML, "System_Setting", lpNestName1)

            Return ""

        ElseIf sStrKey = PD_SYSTEM_SETTING.sSettingXML & ":System_Setting:PreviewSize" _
            Or sStrKey = PD_SYSTEM_SETTING.sSettingXML & ":System_Setting:PrintMenu" Then

            Err.Clear()

            ' PreviewSize and PrintMenu default to "0".
            Call PF_SETXMLSTRING("0", PD_SYSTEM_SETTING.sSettingXML, "System_Setting", lpNestName1)

            Return "0"
        ElseIf sStrKey = PD_SYSTEM_SETTING.sSettingXML & ":System_Setting:MdbChangeBounds" Then

            'MDBパスを入れる
            Call PF_SETXMLSTRING("", PD_SYSTEM_SETTING.sSettingXML, "System_Setting", "MdbChangeBounds")

            Return ""

        ElseIf sStrKey = PD_SYSTEM_SETTING.sSettingXML & ":System_Setting:Font" Then

            'フォント設定の場合

            'ノーマルなフォント設定

            Select Case lpNestName2 & ":" & lpNestName3
                ' Font has two more levels: lpNestName2 names a group and lpNestName3 an item, for
                ' example "Reference:Size" for System_Setting/Font/Reference/Size. Both groups
                ' default to the system menu font. Any other pair matches no Case, and the
                ' function ends without a Return, giving Nothing.
                Case "PrintMenu" & ":" & "Name"
                    ' Stores the system menu font name in the file and returns it, so later reads
                    ' get the stored value even if the system font changes.
                    Call PF_SETXMLSTRING(System.Drawing.SystemFonts.MenuFont.Name _
                                  , PD_SYSTEM_SETTING.sSettingXML _
                                  , "System_Setting" _
                                  , lpNestName1 _
                                  , lpNestName2 _
                                  , lpNestName3)

                    Return System.Drawing.SystemFonts.MenuFont.Name

                Case "PrintMenu" & ":" & "Size"
                    ' SizeInPoints is a Single, and ToString uses the current culture. A 9-point
                    ' font stores "9", and a fractional size is written with that culture's
                    ' decimal separator.
                    Call PF_SETXMLSTRING(System.Drawing.SystemFonts.MenuFont.SizeInPoints.ToString _
                             , PD_SYSTEM_SETTING.sSettingXML _
                             , "System_Setting" _
                             , lpNestName1 _
                             , lpNestName2 _
                             , lpNestName3)

                    Return System.Drawing.SystemFonts.MenuFont.SizeInPoints.ToString


                Case "Reference" & ":" & "Name"
                    ' The Reference group gets the same menu-font defaults as PrintMenu, written
                    ' at its own path.
                    Call PF_SETXMLSTRING(System.Drawing.SystemFonts.MenuFont.Name _
                                         , PD_SYSTEM_SETTING.sSettingXML _
                                         , "System_Setting" _
                                         , lpNestName1 _
                                         , lpNestName2 _
                                         , lpNestName3)

                    Return System.Drawing.SystemFonts.MenuFont.Name

                Case "Reference" & ":" & "Size"
                    ' Stores and returns the menu font size for the Reference group, formatted as
                    ' in the PrintMenu case.
                    Call PF_SETXMLSTRING(System.Drawing.SystemFonts.MenuFont.SizeInPoints.ToString _
                             , PD_SYSTEM_SETTING.sSettingXML _
                             , "System_Setting" _
                             , lpNestName1 _
                             , lpNestName2 _
                             , lpNestName3)

                    Return System.Drawing.SystemFonts.MenuFont.SizeInPoints.ToString

            End Select

        Else


            ' Keys with no default, in any file, show every argument, and the caller receives
            ' Nothing.
            MsgBox("下記設定取得エラー" & vbCrLf _
                   & "lpFileName = " & lpFileName & vbCrLf _
                   & "lpRootName = " & lpRootName & vbCrLf _
                   & "lpNestName1 = " & lpNestName1 & vbCrLf _
                   & "lpNestName2 = " & lpNestName2 & vbCrLf _
                   & "lpNestName3 = " & lpNestName3 & vbCrLf _
                   & "lpNestName4 = " & lpNestName4 & vbCrLf _
                   & "lpNestName5 = " & lpNestName5 & vbCrLf _
                   & "lpNestName6 = " & lpNestName6 & vbCrLf _
                   & "lpNestName7 = " & lpNestName7 & vbCrLf _
                   & "lpNestName8 = " & lpNestName8 & vbCrLf _
                   & "lpNestName9 = " & lpNestName9 & vbCrLf _
                   & "lpNestName10 = " & lpNestName10, vbCritical, _
                   PD_APPTITLE & " PF_GETXMLSTRING")

            Err.Clear()

            Return Nothing

        End If

    End Function

    ''' <summary>
    '''   XMLドキュメントより要素を検索する
    ''' </summary>
    ''' <overloads>
    '''   XMLドキュメントより要素を検索する
    ''' </overloads>
    ''' <param name="lpFileName">   [In]XMLファイル名 </param>
    ''' <param name="lpRootName">   [In]XML親要素名 </param>
    ''' <param name="lpNestName1">   [In]XML子要素名 </param>
    ''' <param name="lpNestName2">   [In]XML子要素名 </param>
    ''' <param name="lpNestName3">   [In]XML子要素名 </param>
    ''' <returns> 取得された値 </returns>
    Public Function PF_GETXMLNODESTRING(ByVal lpFileName As String _
                                        , ByVal lpRootName As String _
                                        , ByVal lpNestName1 As String _
                                        , Optional ByVal lpNestName2 As String = Nothing _
                                        , Optional ByVal lpNestName3 As String = Nothing _
                                        , Optional ByVal lpNestName4 As String = Nothing _
                                        , Optional ByVal lpNestName5 As String = Nothing _
                                        , Optional ByVal lpNestName6 As String = Nothing _
                                        , Optional ByVal lpNestName7 As String = Nothing _
                                        , Optional ByVal lpNestName8 As String = Nothing _
                                        , Optional ByVal lpNestName9 As String = Nothing _
                                        , Optional ByVal lpNestName10 As String = Nothing _
                                        ) As String

        ' Errors in the lookup or in reading the first child jump to the handler below.
        On Error GoTo Err_PF_GETXMLNODESTRING

        Dim oXmlNode As XmlNode = Nothing

        oXmlNode = PF_GETXMLSELECTNODES(lpFileName, lpRootName, lpNestName1, _
                                        lpNestName2, lpNestName3, lpNestName4, lpNestName5, _
                                        lpNestName6, lpNestName7, lpNestName8, lpNestName9, _
                                        lpNestName10)

        ' Returns the text of the first child node of the located element. For <Name>abc</Name>
        ' that child is the text node, giving "abc". For
        ' <Item><Index>1</Index><Name>x</Name></Item> it gives only "1". A missing node, or one
        ' without children, ends in the handler.
        Return oXmlNode.ChildNodes(0).InnerText

Err_PF_GETXMLNODESTRING:

        MsgBox("ＸＭＬファイル取得に失敗しました。" & vbCrLf _
               & "lpFileNameをご確認ください。lpFileName = " & lpFileName & vbCrLf _
               & "lpRootName = " & lpRootName & vbCrLf _
               & "lpNestName1 = " & lpNestName1 & vbCrLf _
               & "lpNestName2 = " & lpNestName2 & vbCrLf _
               & "lpNestName3 = " & lpNestName3 & vbCrLf _
               & "lpNestName4 = " & lpNestName4 & vbCrLf _
               & "lpNestName5 = " & lpNestName5 & vbCrLf _
               & "lpNestName6 = " & lpNestName6 & vbCrLf _
               & "lpNestName7 = " & lpNestName7 & vbCrLf _
               & "lpNestName8 = " & lpNestName8 & vbCrLf _
               & "lpNestName9 = " & lpNestName9 & vbCrLf _
               & "lpNestName10 = " & lpNestName10 _
               , vbInformation, PD_APPTITLE & " PF_GETXMLNODESTRING")

        Err.Clear()

        ' A failure gives an empty string here, while PF_GETXMLSELECTNODESINNERTEXT gives Nothing
        ' for a path that matches nothing.
        Return ""

    End Function

    ''' <summary>
    '''   XMLドキュメントより要素を検索して値を設定する
    ''' </summary>
    ''' <overloads>
    '''   XMLドキュメントより要素を検索して値を設定する
    ''' </overloads>
    ''' <param name="lpSetValue">  [In]書き込む値 </param>
    ''' <param name="lpFileName">  [In]XMLファイル名 </param>
    ''' <param name="lpRootName">  [In]XML親要素名 </param>
    ''' <param name="lpNestName1">  [In]XML子要素名 </param>
    ''' <param name="lpNestName2">  [In]XML子要素名 </param>
    ''' <param name="lpNestName3">  [In]XML子要素名 </param>
    ''' <returns> boolean 設定の成否 </returns>
    Public Function PF_SETXMLSTRING(ByVal lpSetValue As String _
                                    , ByVal lpFileName As String _
                                    , ByVal lpRootName As String _
                                    , ByVal lpNestName1 As String _
                                    , Optional ByVal lpNestName2 As String = Nothing _
                                    , Optional ByVal lpNestName3 As String = Nothing _
                                    , Optional ByVal lpNestName4 As String = Nothing _
                                    , Optional ByVal lpNestName5 As String = Nothing _
                                    , Optional ByVal lpNestName6 As String = Nothing _
                                    , Optional ByVal lpNestName7 As String = Nothing _
                                    , Optional ByVal lpNestName8 As String = Nothing _
                                    , Optional ByVal lpNestName9 As String = Nothing _
                                    , Optional ByVal lpNestName10 As String = Nothing _
                                    ) As Boolean

        ' The load sits outside the Try, so a missing or malformed file throws to the caller
        ' instead of reaching the Catch and its create logic.
        Dim oXmlDoc As XDocument = XDocument.Load(lpFileName)

        ' The function-name variable holds the result; it stays True unless the final Else in the
        ' Catch sets it to False.
        PF_SETXMLSTRING = True

        Try
            ' The branch is chosen from the deepest non-empty name, as in PF_GETXMLSTRING. A
            ' missing element anywhere on the chain throws and moves to the Catch, where only the
            ' listed settings are created.
            If lpNestName10 <> Nothing Then                             'NestName10ある場合

                ' Setting Value replaces all of the element's content with the text, so any child
                ' elements under it are dropped.
                oXmlDoc.Element(lpRootName).Element(lpNestName1).Element(lpNestName2) _
                .Element(lpNestName3).Element(lpNestName4).Element(lpNestName5) _
                .Element(lpNestName6).Element(lpNestName7).Element(lpNestName8) _
                .Element(lpNestName9).Element(lpNestName10).Value = lpSetValue

            ElseIf lpNestName9 <> Nothing Then                          'NestName9ある場合

                oXmlDoc.Element(lpRootName).Element(lpNestName1).Element(lpNestName2) _
                .Element(lpNestName3).Element(lpNestName4).Element(lpNestName5) _
                .Element(lpNestName6).Element(lpNestName7).Element(lpNestName8) _
                .Element(lpNestName9).Value = lpSetValue

            ElseIf lpNestName8 <> Nothing Then                          'NestName8ある場合

                oXmlDoc.Element(lpRootName).Element(lpNestName1).Element(lpNestName2) _
                .Element(lpNestName3).Element(lpNestName4).Element(lpNestName5) _
                .Element(lpNestName6).Element(lpNestName7).Element(lpNestName8).Value = lpSetValue

            ElseIf lpNestName7 <> Nothing Then                          'NestName7ある場合

                oXmlDoc.Element(lpRootName).Element(lpNestName1).Element(lpNestName2) _
                .Element(lpNestName3).Element(lpNestName4).Element(lpNestName5) _
                .Element(lpNestName6).Element(lpNestName7).Value = lpSetValue

            ElseIf lpNestName6 <> Nothing Then                          'NestName6ある場合

                oXmlDoc.Element(lpRootName).Element(lpNestName1).Element(lpNestName2) _
                .Element(lpNestName3).Element(lpNestName4).Element(lpNestName5) _
                .Element(lpNestName6).Value = lpSetValue

            ElseIf lpNestName5 <> Nothing Then                          'NestName5ある場合

                oXmlDoc.Element(lpRootName).Element(lpNestName1).Element(lpNestName2) _
                .Element(lpNestName3).Element(lpNestName4).Element(lpNestName5).Value = lpSetValue

            ElseIf lpNestName4 <> Nothing Then                          'NestName4ある場合

                oXmlDoc.Element(lpRootName).Element(lpNestName1).Element(lpNestName2) _
                .Element(lpNestName3).Element(lpNestName4).Value = lpSetValue

            ElseIf lpNestName3 <> Nothing Then                          'NestName3ある場合

                oXmlDoc.Element(lpRootName).Element(lpNestName1).Element(lpNestName2) _
                .Element(lpNestName3).Value = lpSetValue

            ElseIf lpNestName2 <> Nothing Then                          'NestName2ある場合

                oXmlDoc.Element(lpRootName).Element(lpNestName1) _
                .Element(lpNestName2).Value = lpSetValue

            Else

                oXmlDoc.Element(lpRootName).Element(lpNestName1).Value = lpSetValue

            End If

            ' The whole document is rewritten only after the assignment succeeds; each Catch
            ' branch saves on its own.
            oXmlDoc.Save(lpFileName)

        Catch Ex As Exception

            ' Uses the same file:root:first-name key as PF_GETXMLSTRING, so defaults written from
            ' there land in these branches.
            Dim sStrKey As String = lpFileName & ":" & lpRootName & ":" & lpNestName1

            If sStrKey = PD_SYSTEM_SETTING.sSettingXML & ":System_Setting:MenuColor" Then
                'メニューカラー設定がない場合、最後のフラグにする

                Try
                    ' First attempt: add lpNestName2 with the value under the last lpNestName1
                    ' element. Last throws when no such element exists, and the inner Catch then
                    ' builds the whole group, such as
                    ' <MenuColor><lpNestName2>value</lpNestName2></MenuColor>, at the end of the
                    ' root.
                    Dim NewXmlElement As New XElement(lpNestName2, lpSetValue)

                    'XMLにサブ構造を追加
                    oXmlDoc.Elements(lpRootName).Elements(lpNestName1).Last.Add(NewXmlElement)
                    ' Saves only when the element was added under an existing group.
                    oXmlDoc.Save(lpFileName)

                Catch Ex2 As Exception
                    'サブ構造を作成
                    Dim NewXmlElement As New XElement(lpNestName1, New XElement(lpNestName2, lpSetValue))

                    'XMLの最後にサブ構造を追加
                    oXmlDoc.Elements(lpRootName).Last.Add(NewXmlElement)
                    ' On the document, Elements(lpRootName) yields the root only when its name
                    ' matches. With a wrong root name, Last throws here, and that error is not
                    ' caught and leaves the function.
                    oXmlDoc.Save(lpFileName)
                End Try

                ' True is reported because the element now exists with the value, even though the
                ' first assignment failed.
                PF_SETXMLSTRING = True

            ElseIf sStrKey = PD_SYSTEM_SETTING.sSettingXML & ":System_Setting:PreviewMenu" _
                Or sStrKey = PD_SYSTEM_SETTING.sSettingXML & ":System_Setting:BlankLine" _
                Or sStrKey = PD_SYSTEM_SETTING.sSettingXML & ":System_Setting:UpdateCheck" _
                Or sStrKey = PD_SYSTEM_SETTING.sSettingXML & ":System_Setting:UpdateNext" _
                Or sStrKey = PD_SYSTEM_SETTING.sSettingXML & ":System_Setting:YbcodeCheck" _
                Or sStrKey = PD_SYSTEM_SETTING.sSettingXML & ":System_Setting:YbcodeNext" _
                Or sStrKey = PD_SYSTEM_SETTING.sSettingXML & ":System_Setting:SaveComplet" _
                Or sStrKey = PD_SYSTEM_SETTING.sSettingXML & ":System_Setting:PreviewSize" _
                Or sStrKey = PD_SYSTEM_SETTING.sSettingXML & ":System_Setting:AppEnd" _
                Or sStrKey = PD_SYSTEM_SETTING.sSettingXML & ":System_Setting:PrintMenu" _
                Or sStrKey = PD_SYSTEM_SETTING.sSettingXML & ":System_Setting:MdbChangeBounds" _
                Or sStrKey = PD_SYSTEM_SETTING.sSettingXML & ":System_Setting:WindowMax" _
                Or sStrKey = PD_SYSTEM_SETTING.sSettingXML & ":System_Setting:MainMenu" _
                Or sStrKey = PD_SYSTEM_SETTING.sSettingXML & ":System_Setting:MenuWidth" _
                Or sStrKey = PD_SYSTEM_SETTING.sSettingXML & ":System_Setting:MenuHeight" _
                Or sStrKey = PD_SYSTEM_SETTING.sSettingXML & ":System_Setting:PsetNocheck" _
                Or sStrKey = PD_SYSTEM_SETTING.sSettingXML & ":System_Setting:PsetNoCopy" _
                Then
                '変数がなかった場合は新しく作成が必要
                Try
                    ' A flat setting is appended as a new direct child of the root; for example,
                    ' WindowMax with "OFF" becomes <WindowMax>OFF</WindowMax> at the end of
                    ' System_Setting. This path runs when the chain in the Try failed.
                    Dim NewXmlElement As New XElement(lpNestName1, lpSetValue)

                    'サブ構造を追加
                    oXmlDoc.Elements(lpRootName).Last.Add(NewXmlElement)
                    oXmlDoc.Save(lpFileName)

                Catch Ex2 As Exception
                End Try

                ' True is returned whether or not the create succeeded, because the empty Catch
                ' above absorbs any failure.
                PF_SETXMLSTRING = True

            ElseIf sStrKey = PD_SYSTEM_SETTING.sSettingXML & ":System_Setting:Font" Then
                ' A Name write creates the whole lpNestName2 group when none exists, while a Size
                ' write only adds under an existing group, so for a new font group Name has to be
                ' written before Size. Errors in this branch are not caught and reach the caller.
                If lpNestName3 = CN_XML_ELEMENT_NAME _
                    AndAlso oXmlDoc.Elements(lpRootName).Elements(lpNestName1).Elements(lpNestName2).Count = 0 Then
                    ' Creates the group with its Name child under the last Font element; for
                    ' example, group Reference with a font name gives <Reference><Name>font
                    ' name</Name></Reference>.
                    Dim NewXmlElement As New XElement(lpNestName2, New XElement(lpNestName3, lpSetValue))

                    'XMLにサブ構造を追加
                    oXmlDoc.Elements(lpRootName).Elements(lpNestName1).Last.Add(NewXmlElement)
                    oXmlDoc.Save(lpFileName)
                Else
                    ' Adds the item under the last existing group. Every Size write, and a Name
                    ' write when the group exists but lacks Name, comes here; Last throws when the
                    ' group is missing.
                    Dim NewXmlElement As New XElement(lpNestName3, lpSetValue)

                    'XMLにサブ構造を追加
                    oXmlDoc.Elements(lpRootName).Elements(lpNestName1).Elements(lpNestName2).Last.Add(NewXmlElement)
                    oXmlDoc.Save(lpFileName)

                End If
            Else
                ' Err.Description carries the caught exception's message, because a VB Catch block
                ' fills the Err object.
                MsgBox(Err.Description)

                Err.Clear()
                ' This is the only place the result becomes False: a failed write to an element
                ' outside every creatable case.
                PF_SETXMLSTRING = False

            End If

        End Try

        ' Returns the flag built up above: True after a direct write or one of the create
        ' branches, False from the final Else.
        Return PF_SETXMLSTRING

    End Function

    ''' <summary>
    '''   XMLドキュメントより要素を検索する
    ''' </summary>
    ''' <overloads>
    '''   XMLドキュメントより要素を検索する
    ''' </overloads>
    ''' <param name="lpFileName">   [In]XMLファイル名 </param>
    ''' <param name="lpRootName">   [In]XML親要素名 </param>
    ''' <param name="lpNestName1">   [In]XML子要素名 </param>
    ''' <param name="lpNestName2">   [In]XML子要素名 </param>
    ''' <param name="lpNestName3">   [In]XML子要素名 </param>
    '''  <returns> 検索結果 </returns>
    Public Function PF_GETXMLCHILDCOUNT(ByVal lpFileName As String _
                                        , ByVal lpRootName As String _
                                        , ByVal lpNestName1 As String _
                                        , Optional ByVal lpNestName2 As String = Nothing _
                                        , Optional ByVal lpNestName3 As String = Nothing _
                                        , Optional ByVal lpNestName4 As String = Nothing _
                                        , Optional ByVal lpNestName5 As String = Nothing _
                                        , Optional ByVal lpNestName6 As String = Nothing _
                                        , Optional ByVal lpNestName7 As String = Nothing _
                                        , Optional ByVal lpNestName8 As String = Nothing _
                                        , Optional ByVal lpNestName9 As String = Nothing _
                                        , Optional ByVal lpNestName10 As String = Nothing _
                                        ) As Integer

        ' The XmlResolver is set to Nothing, so resources the file refers to, such as an external
        ' DTD, are not fetched during Load. The load sits outside the Try, so a bad file throws to
        ' the caller instead of returning 0.
        Dim oXmlDoc As New XmlDocument()
        oXmlDoc.XmlResolver = Nothing
        oXmlDoc.Load(lpFileName)

        Dim oXmlElem As XmlElement

        Try
            oXmlElem = oXmlDoc.DocumentElement

            ' The XPath has no leading slash, but it is evaluated from the document node, so
            ' "System_Setting/Font" still starts at the root element. ChildNodes of the first
            ' match counts every child node, text included: <Font><Reference/><PrintMenu/></Font>
            ' gives 2, and <AppEnd>ON</AppEnd> gives 1 for its text node.
            If lpNestName10 <> Nothing Then
                Return CInt(oXmlDoc.SelectNodes(lpRootName & "/" & lpNestName1 & "/" & lpNestName2 _
                                                & "/" & lpNestName3 & "/" & lpNestName4 & "/" & lpNestName5 _
                                                & "/" & lpNestName6 & "/" & lpNestName7 & "/" & lpNestName8 _
                                                & "/" & lpNestName9 & "/" & lpNestName10)(0).ChildNodes.Count)

            ElseIf lpNestName9 <> Nothing Then
                Return CInt(oXmlDoc.SelectNodes(lpRootName & "/" & lpNestName1 & "/" & lpNestName2 _
                                                & "/" & lpNestName3 & "/" & lpNestName4 & "/" & lpNestName5 _
                                                & "/" & lpNestName6 & "/" & lpNestName7 & "/" & lpNestName8 _
                                                & "/" & lpNestName9)(0).ChildNodes.Count)

            ElseIf lpNestName8 <> Nothing Then
                Return CInt(oXmlDoc.SelectNodes(lpRootName & "/" & lpNestName1 & "/" & lpNestName2 _
                                                & "/" & lpNestName3 & "/" & lpNestName4 & "/" & lpNestName5 _
                                                & "/" & lpNestName6 & "/" & lpNestName7 & "/" & lpNestName8)(0).ChildNodes.Count)

            ElseIf lpNestName7 <> Nothing Then
                Return CInt(oXmlDoc.SelectNodes(lpRootName & "/" & lpNestName1 & "/" & lpNestName2 _
                                                & "/" & lpNestName3 & "/" & lpNestName4 & "/" & lpNestName5 _
                                                & "/" & lpNestName6 & "/" & lpNestName7)(0).ChildNodes.Count)

            ElseIf lpNestName6 <> Nothing Then
                Return CInt(oXmlDoc.SelectNodes(lpRootName & "/" & lpNestName1 & "/" & lpNestName2 _
                                                & "/" & lpNestName3 & "/" & lpNestName4 & "/" & lpNestName5 _
                                                & "/" & lpNestName6)(0).ChildNodes.Count)

            ElseIf lpNestName5 <> Nothing Then
                Return CInt(oXmlDoc.SelectNodes(lpRootName & "/" & lpNestName1 & "/" & lpNestName2 _
                                                & "/" & lpNestName3 & "/" & lpNestName4 & "/" & lpNestName5)(0).ChildNodes.Count)

            ElseIf lpNestName4 <> Nothing Then
                Return CInt(oXmlDoc.SelectNodes(lpRootName & "/" & lpNestName1 & "/" & lpNestName2 _
                                                & "/" & lpNestName3 & "/" & lpNestName4)(0).ChildNodes.Count)

            ElseIf lpNestName3 <> Nothing Then
                Return CInt(oXmlDoc.SelectNodes(lpRootName & "/" & lpNestName1 & "/" & lpNestName2 _
                                                & "/" & lpNestName3)(0).ChildNodes.Count)

            ElseIf lpNestName2 <> Nothing Then
                Return CInt(oXmlDoc.SelectNodes(lpRootName & "/" & lpNestName1 _
                                                & "/" & lpNestName2)(0).ChildNodes.Count)

            Else
                ' The shallowest path counts the children of the first lpNestName1 element under
                ' the root.
                Return CInt(oXmlDoc.SelectNodes(lpRootName & "/" & lpNestName1)(0).ChildNodes.Count)

            End If

        Catch Ex As Exception
            ' When nothing matches, (0) yields no node, ChildNodes fails, and this Catch returns
            ' 0. That is the same result as an element with no children.
            Return 0

        End Try

    End Function

    ''' <summary>
    '''   XMLドキュメントより要素を検索する
    ''' </summary>
    ''' <overloads>
    '''   XMLドキュメントより要素を検索する
    ''' </overloads>
    ''' <param name="lpFileName">  [In]XMLファイル名 </param>
    ''' <param name="lpRootName">  [In]XML親要素名 </param>
    ''' <param name="lpNestName1">  [In]XML子要素名 </param>
    ''' <param name="lpNestName2">  [In]XML子要素名 </param>
    ''' <param name="lpNestName3">  [In]XML子要素名 </param>
    '''  <returns> 検索結果 </returns>
    Public Function PF_GETXMLNODELIST(ByVal lpFileName As String _
                                      , ByVal lpRootName As String _
                                      , ByVal lpNestName1 As String _
                                      , Optional ByVal lpNestName2 As String = Nothing _
                                      , Optional ByVal lpNestName3 As String = Nothing _
                                      , Optional ByVal lpNestName4 As String = Nothing _
                                      , Optional ByVal lpNestName5 As String = Nothing _
                                      , Optional ByVal lpNestName6 As String = Nothing _
                                      , Optional ByVal lpNestName7 As String = Nothing _
                                      , Optional ByVal lpNestName8 As String = Nothing _
                                      , Optional ByVal lpNestName9 As String = Nothing _
                                      , Optional ByVal lpNestName10 As String = Nothing _
                                      ) As XmlNodeList

        ' Errors jump to the handler. The handler is also reached when the loops below run out
        ' without returning.
        On Error GoTo Err_PF_GETXMLNODELIST

        Dim oXmlDoc As New XmlDocument()
        oXmlDoc.XmlResolver = Nothing
        oXmlDoc.Load(lpFileName)

        Dim oXmlElem As XmlElement
        Dim oXmlNode As XmlNodeList

        oXmlElem = oXmlDoc.DocumentElement

        ' GetElementsByTagName collects, in document order, every descendant of the document
        ' element that has this name, at any depth, not only direct children.
        oXmlNode = oXmlElem.GetElementsByTagName(lpNestName1)

        ' With a single name, the whole list of matches is returned, possibly empty.
        If lpNestName2 = Nothing Then
            Return oXmlNode
        End If

        ' first
        Dim first, second, third, fourth, fifth, sixth, seventh, eighth, ninth As XmlElement
        ' nodes
        Dim firstList, secondList, _
            thirdList, fourthList, _
            fifthList, sixthList, _
            seventhList, eighthList, _
            ninthList As XmlNodeList

        ' Each level walks the previous level's matches in order and returns the list for the last
        ' given name from the first path that gets that far. An intermediate element with no
        ' matches for the next name is skipped in favour of its next sibling match. For names A,
        ' B, C, where the first A has no B and the second has, the result is the C list under the
        ' first B of the second A.
        Dim enum1 = oXmlNode.GetEnumerator()
        While (enum1.MoveNext())
            ' The cast holds because GetElementsByTagName returns only elements.
            first = CType(enum1.Current, XmlElement)
            ' first matched node
            firstList = first.GetElementsByTagName(lpNestName2)
            ' The list is returned even when it is empty; only the intermediate levels skip ahead
            ' on an empty list.
            If lpNestName3 = Nothing Then
                ' return the list at first occurrence
                Return firstList
            End If

            ' The levels below repeat the same pattern, one name deeper each time, until the first
            ' empty name decides which list to return.
            Dim enum2 = firstList.GetEnumerator()
            While (enum2.MoveNext())
                second = CType(enum2.Current, XmlElement)
                secondList = second.GetElementsByTagName(lpNestName3)
                ' With three names, the lpNestName3 list of the first reachable second-level
                ' element is returned.
                If lpNestName4 = Nothing Then
                    Return secondList
                End If

                Dim enum3 = secondList.GetEnumerator()
                While (enum3.MoveNext())
                    third = CType(enum3.Current, XmlElement)
                    thirdList = third.GetElementsByTagName(lpNestName4)
                    If lpNestName5 = Nothing Then
                        Return thirdList
                    End If

                    Dim enum4 = thirdList.GetEnumerator()
                    While (enum4.MoveNext())
                        fourth = CType(enum4.Current, XmlElement)
                        fourthList = fourth.GetElementsByTagName(lpNestName5)
                        If lpNestName6 = Nothing Then
                            Return fourthList
                        End If

                        Dim enum5 = fourthList.GetEnumerator()
                        While (enum5.MoveNext())
                            fifth = CType(enum5.Current, XmlElement)
                            fifthList = fifth.GetElementsByTagName(lpNestName6)
                            If lpNestName7 = Nothing Then
                                Return fifthList
                            End If

                            Dim enum6 = fifthList.GetEnumerator()
                            While (enum6.MoveNext())
                                sixth = CType(enum6.Current, XmlElement)
                                sixthList = sixth.GetElementsByTagName(lpNestName7)
                                If lpNestName8 = Nothing Then
                                    Return sixthList
                                End If

                                Dim enum7 = sixthList.GetEnumerator()
                                While (enum7.MoveNext())
                                    seventh = CType(enum7.Current, XmlElement)
                                    seventhList = seventh.GetElementsByTagName(lpNestName8)
                                    If lpNestName9 = Nothing Then
                                        Return seventhList
                                    End If

                                    Dim enum8 = seventhList.GetEnumerator()
                                    While (enum8.MoveNext())
                                        eighth = CType(enum8.Current, XmlElement)
                                        eighthList = eighth.GetElementsByTagName(lpNestName9)
                                        If lpNestName10 = Nothing Then
                                            Return eighthList
                                        End If

                                        Dim enum9 = eighthList.GetEnumerator()
                                        While (enum9.MoveNext())
                                            ninth = CType(enum9.Current, XmlElement)
                                            ' At the deepest level, the lpNestName10 list of the
                                            ' first ninth-level element reached is returned at
                                            ' once.
                                            ninthList = ninth.GetElementsByTagName(lpNestName10)
                                            ' last node finally
                                            Return ninthList

                                        End While

                                    End While

                                End While

                            End While

                        End While

                    End While

                End While

            End While

        End While

' If every loop runs out before a Return, such as when no lpNestName1 element exists and more
' names were given, execution also reaches this label, and Err.Description is then empty.
Err_PF_GETXMLNODELIST:

        ' The first box shows the error text alone; the second lists every argument.
        MsgBox(Err.Description)

        MsgBox("下記設定取得エラー" & vbCrLf _
                 & "lpFileName = " & lpFileName & vbCrLf _
                 & "lpRootName = " & lpRootName & vbCrLf _
                 & "lpNestName1 = " & lpNestName1 & vbCrLf _
                 & "lpNestName2 = " & lpNestName2 & vbCrLf _
                 & "lpNestName3 = " & lpNestName3 & vbCrLf _
                 & "lpNestName4 = " & lpNestName4 & vbCrLf _
                 & "lpNestName5 = " & lpNestName5 & vbCrLf _
                 & "lpNestName6 = " & lpNestName6 & vbCrLf _
                 & "lpNestName7 = " & lpNestName7 & vbCrLf _
                 & "lpNestName8 = " & lpNestName8 & vbCrLf _
                 & "lpNestName9 = " & lpNestName9 & vbCrLf _
                 & "lpNestName10 = " & lpNestName10, vbCritical, _
                 PD_APPTITLE & " PF_GETXMLSTRING")

        Err.Clear()

        ' Callers receive Nothing, not an empty list, on failure.
        Return Nothing

    End Function

    ''' <summary>
    '''   XMLドキュメントより要素を検索する
    ''' </summary>
    ''' <overloads>
    '''   XMLドキュメントより要素を検索する
    ''' </overloads>
    ''' <param name="lpFileName">  [In]XMLファイル名 </param>
    ''' <param name="lpRootName">  [In]XML親要素名 </param>
    ''' <param name="lpNestName1">  [In]XML子要素名 </param>
    ''' <param name="lpNestName2">  [In]XML子要素名 </param>
    ''' <param name="lpNestName3">  [In]XML子要素名 </param>
    '''  <returns> 検索結果 </returns>
    Public Function PF_GETXMLSELECTNODES(ByVal lpFileName As String _
                                      , ByVal lpRootName As String _
                                      , ByVal lpNestName1 As String _
                                      , Optional ByVal lpNestName2 As String = Nothing _
                                      , Optional ByVal lpNestName3 As String = Nothing _
                                      , Optional ByVal lpNestName4 As String = Nothing _
                                      , Optional ByVal lpNestName5 As String = Nothing _
                                      , Optional ByVal lpNestName6 As String = Nothing _
                                      , Optional ByVal lpNestName7 As String = Nothing _
                                      , Optional ByVal lpNestName8 As String = Nothing _
                                      , Optional ByVal lpNestName9 As String = Nothing _
                                      , Optional ByVal lpNestName10 As String = Nothing _
                                      ) As XmlNode

        ' Only load or XPath errors reach the handler; a path that matches nothing is not an error
        ' here.
        On Error GoTo Err_PF_GETXMLSELECTNODES

        Dim oXmlDoc As New XmlDocument()
        Dim sXmlSelect As String

        ' With no resolver, Load does not fetch resources such as an external DTD that the file
        ' refers to.
        oXmlDoc.XmlResolver = Nothing
        oXmlDoc.Load(lpFileName)

        ' Builds an absolute XPath from the document root. Names are appended only while
        ' non-empty, so the first empty name ends the path and later ones are ignored:
        ' "DspMessage", "Form", "Font", "", "Size" gives "/DspMessage/Form/Font".
        sXmlSelect = "/" & lpRootName & "/" & lpNestName1

        ' In VB, Nothing compares equal to "", so omitted optional arguments also end the path.
        If lpNestName2 <> "" Then
            sXmlSelect = sXmlSelect & "/" & lpNestName2
            If lpNestName3 <> "" Then
                sXmlSelect = sXmlSelect & "/" & lpNestName3
                If lpNestName4 <> "" Then
                    sXmlSelect = sXmlSelect & "/" & lpNestName4
                    If lpNestName5 <> "" Then
                        sXmlSelect = sXmlSelect & "/" & lpNestName5
                        If lpNestName6 <> "" Then
                            sXmlSelect = sXmlSelect & "/" & lpNestName6
                            If lpNestName7 <> "" Then
                                sXmlSelect = sXmlSelect & "/" & lpNestName7
                                If lpNestName8 <> "" Then
                                    sXmlSelect = sXmlSelect & "/" & lpNestName8
                                    If lpNestName9 <> "" Then
                                        sXmlSelect = sXmlSelect & "/" & lpNestName9
                                        If lpNestName10 <> "" Then
                                            sXmlSelect = sXmlSelect & "/" & lpNestName10
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' SelectSingleNode returns the first match in document order, or Nothing when no node
        ' matches, with no box shown. A name holding XPath syntax, such as a predicate from
        ' PF_XMLSTRING_INDEX, becomes part of the expression.
        Return oXmlDoc.SelectSingleNode(sXmlSelect)

Err_PF_GETXMLSELECTNODES:

        MsgBox("下記設定取得エラー" & vbCrLf _
                 & "lpFileName = " & lpFileName & vbCrLf _
                 & "lpRootName = " & lpRootName & vbCrLf _
                 & "lpNestName1 = " & lpNestName1 & vbCrLf _
                 & "lpNestName2 = " & lpNestName2 & vbCrLf _
                 & "lpNestName3 = " & lpNestName3 & vbCrLf _
                 & "lpNestName4 = " & lpNestName4 & vbCrLf _
                 & "lpNestName5 = " & lpNestName5 & vbCrLf _
                 & "lpNestName6 = " & lpNestName6 & vbCrLf _
                 & "lpNestName7 = " & lpNestName7 & vbCrLf _
                 & "lpNestName8 = " & lpNestName8 & vbCrLf _
                 & "lpNestName9 = " & lpNestName9 & vbCrLf _
                 & "lpNestName10 = " & lpNestName10, vbCritical, _
                 PD_APPTITLE & " PF_GETXMLSTRING")

        ' Resets Err so the returned Nothing is the only sign of the failure.
        Err.Clear()

        Return Nothing

    End Function

    ''' <summary>
    '''   XMLドキュメントより値を取得する
    ''' </summary>
    ''' <overloads>
    '''   XMLドキュメントより値を取得する
    ''' </overloads>
    ''' <param name="lpFileName">  [In]XMLファイル名 </param>
    ''' <param name="lpRootName">  [In]XML親要素名 </param>
    ''' <param name="lpNestName1">  [In]XML子要素名 </param>
    ''' <param name="lpNestName2">  [In]XML子要素名 </param>
    ''' <param name="lpNestName3">  [In]XML子要素名 </param>
    '''   <returns> 検索結果 </returns>
    Public Function PF_GETXMLSELECTNODESINNERTEXT(ByVal lpFileName As String _
                                      , ByVal lpRootName As String _
                                      , ByVal lpNestName1 As String _
                                      , Optional ByVal lpNestName2 As String = Nothing _
                                      , Optional ByVal lpNestName3 As String = Nothing _
                                      , Optional ByVal lpNestName4 As String = Nothing _
                                      , Optional ByVal lpNestName5 As String = Nothing _
                                      , Optional ByVal lpNestName6 As String = Nothing _
                                      , Optional ByVal lpNestName7 As String = Nothing _
                                      , Optional ByVal lpNestName8 As String = Nothing _
                                      , Optional ByVal lpNestName9 As String = Nothing _
                                      , Optional ByVal lpNestName10 As String = Nothing _
                                      ) As String

        On Error GoTo Err_PF_GETXMLSELECTNODESINNERTEXT

        Dim oXmlNode As XmlNode

        ' The lookup shows its own box and returns Nothing on load or XPath errors, so those cases
        ' also end at the Nothing check below without a second box.
        oXmlNode = PF_GETXMLSELECTNODES(lpFileName, lpRootName, lpNestName1, _
                                        lpNestName2, lpNestName3, lpNestName4, lpNestName5, _
                                        lpNestName6, lpNestName7, lpNestName8, lpNestName9, _
                                        lpNestName10)

        ' A path that matches nothing returns Nothing without any message, unlike the empty string
        ' that PF_GETXMLNODESTRING returns on failure.
        If Nothing Is oXmlNode Then
            Return Nothing
        End If

        ' InnerText joins all descendant text, so <Font><Name>A</Name><Size>9</Size></Font> gives
        ' "A9". Callers should point at a leaf element.
        Return oXmlNode.InnerText

Err_PF_GETXMLSELECTNODESINNERTEXT:

        MsgBox("下記設定取得エラー" & vbCrLf _
                 & "lpFileName = " & lpFileName & vbCrLf _
                 & "lpRootName = " & lpRootName & vbCrLf _
                 & "lpNestName1 = " & lpNestName1 & vbCrLf _
                 & "lpNestName2 = " & lpNestName2 & vbCrLf _
                 & "lpNestName3 = " & lpNestName3 & vbCrLf _
                 & "lpNestName4 = " & lpNestName4 & vbCrLf _
                 & "lpNestName5 = " & lpNestName5 & vbCrLf _
                 & "lpNestName6 = " & lpNestName6 & vbCrLf _
                 & "lpNestName7 = " & lpNestName7 & vbCrLf _
                 & "lpNestName8 = " & lpNestName8 & vbCrLf _
                 & "lpNestName9 = " & lpNestName9 & vbCrLf _
                 & "lpNestName10 = " & lpNestName10, vbCritical, _
                 PD_APPTITLE & " PF_GETXMLSTRING")

        Err.Clear()

        Return Nothing

    End Function

    ''' <summary>
    '''   XMLドキュメントより値を取得する
    ''' </summary>
    ''' <overloads>
    '''   XMLドキュメントより値を取得する
    ''' </overloads>
    ''' <param name="lpFileName">  [In]XMLファイル名 </param>
    ''' <param name="lpRootName">  [In]XML親要素名 </param>
    ''' <param name="lpNestName1">  [In]XML子要素名 </param>
    ''' <param name="lpNestName2">  [In]XML子要素名 </param>
    ''' <param name="lpNestName3">  [In]XML子要素名 </param>
    '''   <returns> 検索結果 </returns>
    Public Function PF_GETXMLSELECTNODELIST(ByVal lpFileName As String _
                                      , ByVal lpRootName As String _
                                      , ByVal lpNestName1 As String _
                                      , Optional ByVal lpNestName2 As String = Nothing _
                                      , Optional ByVal lpNestName3 As String = Nothing _
                                      , Optional ByVal lpNestName4 As String = Nothing _
                                      , Optional ByVal lpNestName5 As String = Nothing _
                                      , Optional ByVal lpNestName6 As String = Nothing _
                                      , Optional ByVal lpNestName7 As String = Nothing _
                                      , Optional ByVal lpNestName8 As String = Nothing _
                                      , Optional ByVal lpNestName9 As String = Nothing _
                                      , Optional ByVal lpNestName10 As String = Nothing _
                                      ) As XmlNodeList

        On Error GoTo Err_PF_GETXMLSELECTNODELIST

        Dim oXmlDoc As New XmlDocument()
        Dim sXmlSelect As String

        oXmlDoc.XmlResolver = Nothing
        oXmlDoc.Load(lpFileName)

        ' Builds the same absolute path as PF_GETXMLSELECTNODES, stopping at the first empty name.
        sXmlSelect = "/" & lpRootName & "/" & lpNestName1

        If lpNestName2 <> "" Then
            sXmlSelect = sXmlSelect & "/" & lpNestName2
            If lpNestName3 <> "" Then
                sXmlSelect = sXmlSelect & "/" & lpNestName3
                If lpNestName4 <> "" Then
                    sXmlSelect = sXmlSelect & "/" & lpNestName4
                    If lpNestName5 <> "" Then
                        sXmlSelect = sXmlSelect & "/" & lpNestName5
                        If lpNestName6 <> "" Then
                            sXmlSelect = sXmlSelect & "/" & lpNestName6
                            If lpNestName7 <> "" Then
                                sXmlSelect = sXmlSelect & "/" & lpNestName7
                                If lpNestName8 <> "" Then
                                    sXmlSelect = sXmlSelect & "/" & lpNestName8
                                    If lpNestName9 <> "" Then
                                        sXmlSelect = sXmlSelect & "/" & lpNestName9
                                        If lpNestName10 <> "" Then
                                            sXmlSelect = sXmlSelect & "/" & lpNestName10
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' SelectNodes returns every match, so "/DspMessage/Form" with three Form elements gives a
        ' list of three. No match gives an empty list, not Nothing.
        Return oXmlDoc.SelectNodes(sXmlSelect)

Err_PF_GETXMLSELECTNODELIST:

        MsgBox("下記設定取得エラー" & vbCrLf _
                 & "lpFileName = " & lpFileName & vbCrLf _
                 & "lpRootName = " & lpRootName & vbCrLf _
                 & "lpNestName1 = " & lpNestName1 & vbCrLf _
                 & "lpNestName2 = " & lpNestName2 & vbCrLf _
                 & "lpNestName3 = " & lpNestName3 & vbCrLf _
                 & "lpNestName4 = " & lpNestName4 & vbCrLf _
                 & "lpNestName5 = " & lpNestName5 & vbCrLf _
                 & "lpNestName6 = " & lpNestName6 & vbCrLf _
                 & "lpNestName7 = " & lpNestName7 & vbCrLf _
                 & "lpNestName8 = " & lpNestName8 & vbCrLf _
                 & "lpNestName9 = " & lpNestName9 & vbCrLf _
                 & "lpNestName10 = " & lpNestName10, vbCritical, _
                 PD_APPTITLE & " PF_GETXMLSTRING")

        Err.Clear()

        ' Nothing here means a load or XPath error, since a path without matches gives an empty
        ' list.
        Return Nothing

    End Function

    ''' <summary>
    '''   XMLドキュメントより値を取得する配下のタグを削除する
    ''' </summary>
    ''' <overloads>
    '''   XMLドキュメントより値を取得する
    ''' </overloads>
    ''' <param name="delName"> [In]削除タグ名 </param>
    ''' <param name="lpFileName">  [In]XMLファイル名 </param>
    ''' <param name="lpRootName">  [In]XML親要素名 </param>
    ''' <param name="lpNestName1">  [In]XML子要素名 </param>
    ''' <param name="lpNestName2">  [In]XML子要素名 </param>
    ''' <param name="lpNestName3">  [In]XML子要素名 </param>
    Public Sub PS_DELXMLSELECTNODELIST(ByVal delName As String _
                                        , ByVal lpFileName As String _
                                        , ByVal lpRootName As String _
                                        , ByVal lpNestName1 As String _
                                        , Optional ByVal lpNestName2 As String = Nothing _
                                        , Optional ByVal lpNestName3 As String = Nothing _
                                        , Optional ByVal lpNestName4 As String = Nothing _
                                        , Optional ByVal lpNestName5 As String = Nothing _
                                        , Optional ByVal lpNestName6 As String = Nothing _
                                        , Optional ByVal lpNestName7 As String = Nothing _
                                        , Optional ByVal lpNestName8 As String = Nothing _
                                        , Optional ByVal lpNestName9 As String = Nothing _
                                        , Optional ByVal lpNestName10 As String = Nothing _
                                        )

        ' Errors jump to the handler; the file is saved only when the whole removal succeeds.
        On Error GoTo Err_PS_DELXMLSELECTNODELIST

        Dim oXmlDoc As New XmlDocument()
        Dim sXmlSelect As String

        oXmlDoc.XmlResolver = Nothing
        oXmlDoc.Load(lpFileName)

        ' Same absolute path building as the lookups above, stopping at the first empty name.
        sXmlSelect = "/" & lpRootName & "/" & lpNestName1

        If lpNestName2 <> "" Then
            sXmlSelect = sXmlSelect & "/" & lpNestName2
            If lpNestName3 <> "" Then
                sXmlSelect = sXmlSelect & "/" & lpNestName3
                If lpNestName4 <> "" Then
                    sXmlSelect = sXmlSelect & "/" & lpNestName4
                    If lpNestName5 <> "" Then
                        sXmlSelect = sXmlSelect & "/" & lpNestName5
                        If lpNestName6 <> "" Then
                            sXmlSelect = sXmlSelect & "/" & lpNestName6
                            If lpNestName7 <> "" Then
                                sXmlSelect = sXmlSelect & "/" & lpNestName7
                                If lpNestName8 <> "" Then
                                    sXmlSelect = sXmlSelect & "/" & lpNestName8
                                    If lpNestName9 <> "" Then
                                        sXmlSelect = sXmlSelect & "/" & lpNestName9
                                        If lpNestName10 <> "" Then
                                            sXmlSelect = sXmlSelect & "/" & lpNestName10
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        ' 対象タグが存在しない時は抜ける
        If 0 = oXmlDoc.SelectNodes(sXmlSelect).Count Then
            ' When the path matches nothing, the sub leaves without saving, so the file stays
            ' untouched.
            Exit Sub
        End If
        ' 親ノードの取得
        Dim parentNode As XmlElement = oXmlDoc.SelectNodes(sXmlSelect)(0)
        '配下の削除対象ノードを全削除する
        Dim elementList As XmlNodeList = parentNode.GetElementsByTagName(delName)
        Dim iLoop As Integer
        ' The parent is the first match of the path, cast to XmlElement. The delName list covers
        ' its descendants at every depth, but RemoveChild accepts only direct children, so a
        ' deeper match raises an error and goes to the handler before the save.
        If 0 < elementList.Count Then
            ' The upper bound is fixed when the loop starts, and the list is live and shrinks with
            ' each removal, so each pass removes the current Item(0). With 3 matches the loop runs
            ' 0 to 2 and removes the front element three times.
            For iLoop = 0 To elementList.Count - 1
                parentNode.RemoveChild(elementList.Item(0))
            Next
        End If
        '反映し保存
        oXmlDoc.Save(lpFileName)
        ' Keeps a successful run from falling into the handler below.
        Exit Sub

Err_PS_DELXMLSELECTNODELIST:

        MsgBox("下記設定取得エラー" & vbCrLf _
             & "lpFileName = " & lpFileName & vbCrLf _
             & "lpRootName = " & lpRootName & vbCrLf _
             & "lpNestName1 = " & lpNestName1 & vbCrLf _
             & "lpNestName2 = " & lpNestName2 & vbCrLf _
             & "lpNestName3 = " & lpNestName3 & vbCrLf _
             & "lpNestName4 = " & lpNestName4 & vbCrLf _
             & "lpNestName5 = " & lpNestName5 & vbCrLf _
             & "lpNestName6 = " & lpNestName6 & vbCrLf _
             & "lpNestName7 = " & lpNestName7 & vbCrLf _
             & "lpNestName8 = " & lpNestName8 & vbCrLf _
             & "lpNestName9 = " & lpNestName9 & vbCrLf _
             & "lpNestName10 = " & lpNestName10, vbCritical, _
             PD_APPTITLE & " PS_DELXMLSELECTNODELIST")

        ' Resets Err after the report; the sub returns nothing, so the box is the only sign of
        ' failure.
        Err.Clear()

    End Sub

    ''' <summary>
    '''   XMLドキュメントより値を取得する
    ''' </summary>
    ''' <param name="lpSelectString">  [In]XMLnoname</param>
    '''   <returns> 検索結果 </returns>
    Public Function PF_XMLSTRING_INDEX(ByVal lpSelectString As String) As String
        ' Builds an XPath predicate that selects by the Index attribute: "3" gives "[@Index='3']",
        ' which appended to a step such as "Item" forms "Item[@Index='3']". The value is placed
        ' between single quotes as given.
        Return "[@Index='" + lpSelectString + "']"
    End Function

End Module
