Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports AdvFormEditor
Imports AdvFormEditor.Entity.Base
Imports AdvFormEditor.Entity.Block
Imports AdvFormEditor.Entity.Control
Imports AdvFormEditor.Logic.FormCtrl
Imports Mobile = FENDADEX.EV.AF.Mobile.Form.Function

''' <summary>
''' Builds a sample form through the editor's form controller, which works on shared globals:
''' pobjAdvForm, pobjAdvSelect and pobjAdvBlockLayout. Each control is added by first pointing the
''' selection at a block and line, then calling the controller, and control IDs are assigned at the
''' end. mGenerate registers the layout and clicks OK in the mobile dialog, and the tests read back
''' the generated page and its config. Message boxes are captured by a timer, which reads each box's
''' text and answers it. The xUnit collection keeps these tests from running in parallel with other
''' users of the same globals.
''' </summary>
<Collection("AdvFormEditor globals")>
Public Class MobileGenerationTests
    ''' <summary>
    ''' A form built through the editor's form controller: a line block (a text with the applicant's name; a
    ''' number, 100 at first, with a calculation; a check box with quotes in its text, radio buttons and, if asked, a date, today at first)
    ''' and a detail block (quantity, price and their subtotal, with a total); the text and the detail block are
    ''' written at stage S1; control IDs and columns numbered in order.
    ''' </summary>
    Friend Shared Function mCreateForm(ByVal vblnDate As Boolean) As clsForm
        ' The block array starts with one dummy entry at index 0, so the blocks the controller
        ' adds afterwards are reached as 1 and 2.
        pobjAdvForm = New clsForm With {.pstrName = "出張申請", .pstrTableName = "T_TRIP", .pobjBlock = New clsBlockCtrl(0) {}}
        pobjAdvForm.pobjBlock(0) = New clsBlockCtrl(clsDefinition.enumBlockType.DummyBlock)
        ' Fresh selection and layout objects are created for each build, because mAddControl
        ' writes to the selection.
        pobjAdvSelect = New clsAdvSelect
        pobjAdvBlockLayout = New clsAdvBlockLayout
        Dim objController As New clsAdvFormControl
        objController.AddBlock(clsDefinition.enumBlockType.MultiLineBlock)
        objController.AddBlock(clsDefinition.enumBlockType.DetailBlock)
        Dim objLines = pobjAdvForm.pobjBlock(1).pobjBlock.pobjLine
        objLines(1).pobjItem(1).pstrRight = "S1"
        objLines(1).pobjItem(1).pshtMust = 1
        mAddControl(objController, 1, 1, enumControlType.TextBoxControl)
        mAddControl(objController, 1, 2, enumControlType.TextBoxControl)
        mAddControl(objController, 1, 2, enumControlType.CalcControl)
        mAddControl(objController, 1, 3, enumControlType.CheckBoxControl)
        mAddControl(objController, 1, 3, enumControlType.RadioButtonControl)
        If vblnDate Then mAddControl(objController, 1, 3, enumControlType.DateControl)
        ' Each detail column is marked for S1 before its control is added; the third column holds
        ' the row calculation.
        For intColumn As Short = 1 To 3
            pobjAdvForm.pobjBlock(2).pobjBlock.pobjColumn(intColumn).pobjColumn.pstrRight = "S1"
            mAddControl(objController, 2, intColumn, If(intColumn = 3, enumControlType.DetailCalc, enumControlType.TextBoxControl))
        Next

        Dim objDetail As clsBlockDetail = pobjAdvForm.pobjBlock(2).pobjBlock
        objDetail.pstrTableName() = "T_TRIP_D"
        ' Index 1 of a column is its label, so index 2 is the control added by mAddControl.
        Dim aobjColumn = (From intColumn In {1, 2, 3} Select objDetail.pobjColumn(intColumn).pobjColumn.pobjControl(2)).ToArray
        For Each objControl In aobjColumn.Take(2)
            CType(objControl.pobjCtrl, clsCtrlTextBox).pshtGenre = clsDefinition.enumTextBoxType.Number
        Next
        ' Tokens are an angle-bracketed key ID followed by an operator, and the last token has
        ' none; the config reads this back as multiply, then equal.
        CType(aobjColumn(2).pobjCtrl, clsCtrlDetailCalc).pstrCalcMethod = {"<" & aobjColumn(0).pstrCtrlKeyID & ">*", "<" & aobjColumn(1).pstrCtrlKeyID & ">"}
        ' Naming the subtotal column as the sum column is what produces the total field and its
        ' summary calculation.
        objDetail.pstrSumColumn = aobjColumn(2).pstrCtrlKeyID
        Dim aobjLine2 = objLines(2).pobjItem(1).pobjControl
        CType(aobjLine2(2).pobjCtrl, clsCtrlTextBox).pshtGenre = clsDefinition.enumTextBoxType.Number
        CType(aobjLine2(2).pobjCtrl, clsCtrlTextBox).pstrInitial = "100"
        If vblnDate Then CType(objLines(3).pobjItem(1).pobjControl(4).pobjCtrl, clsCtrlDate).pshtInitial = 1
        ' The back text contains quotes and an ampersand, and the page test expects them
        ' HTML-escaped.
        CType(objLines(3).pobjItem(1).pobjControl(2).pobjCtrl, clsCtrlCheck).pstrPreFixBack = """至急"" & 本日"
        ' The line-2 calculation is the number field times a fixed 1.1.
        CType(aobjLine2(3).pobjCtrl, clsCtrlCalc).pstrCalcMethod = {"<" & aobjLine2(2).pstrCtrlKeyID & ">*", "1.1"}
        CType(objLines(1).pobjItem(1).pobjControl(2).pobjCtrl, clsCtrlTextBox).pobjApplyInitialValue = New [Property].clsTextBoxInitialValue(
            FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyInitialType.UserName, FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyAgentType.Applicant,
            FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplySectionChange.Another)

        ' IDs are assigned only after every control exists, which gives the sequential pstrID
        ' values the config assertions expect.
        pobjFormController.SetControlID()
        Return pobjAdvForm
    End Function

    ''' <summary>
    ''' For the detail block, vshtLine selects a column, and the line item is always 1.
    ''' </summary>
    Private Shared Sub mAddControl(ByVal vobjController As clsAdvFormControl, ByVal vshtBlock As Short, ByVal vshtLine As Short, ByVal vshtType As Short)
        pobjAdvSelect.pshtSelctBlock = vshtBlock
        pobjAdvSelect.pshtSelectLine = vshtLine
        pobjAdvSelect.pshtSelectLineItem = 1
        If vshtBlock = 1 Then vobjController.AddMultiLineCtrl(vshtType) Else vobjController.AddDetailCtrl(vshtType)
    End Sub

    ''' <summary>
    ''' Registers the form's layout as form F01 through the editor's database (the SQL Server stand-in), as the
    ''' editor's register command does, and writes its page with the mobile page dialog's OK into a new folder;
    ''' returns the page's path (folder/F01/MobileF01.aspx).
    ''' </summary>
    Friend Shared Function mGenerate(ByVal vobjForm As clsForm) As String
        Dim strError As String = Nothing
        ' The form is serialized to an XML string and registered under form number F01; if
        ' mCreateData fails, strError becomes the assertion message.
        Dim objLayout As New clsAdvEditLayoutRegistData With {.FormNo = "F01", .LayoutFile = Logic.FormCommon.clsSerializer.SerializeFormXMLString(vobjForm)}
        Assert.True(objLayout.mCreateData(strError), strError)
        ' Each call writes into a new random folder under the temp path, so runs never see earlier
        ' output.
        Dim strDir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        ' A successful run shows exactly two boxes: the confirmation and the completion notice.
        Assert.Equal({"モバイル用フォームを出力します。よろしいですか？", "モバイル用フォームの出力を完了しました。"}, mClickOK("F01", strDir))
        Return Path.Combine(strDir, "F01", "MobileF01.aspx")
    End Function

    <Fact>
    Public Sub GeneratedPageFromTemplate()
        Dim objForm As clsForm = mCreateForm(True)
        Dim strPage As String = File.ReadAllText(mGenerate(objForm))
        Dim objText As clsControl = objForm.pobjBlock(1).pobjBlock.pobjLine(1).pobjItem(1).pobjControl(2)
        Assert.Contains("<title>出張申請</title>", strPage)
        ' The text box ID comes from SetControlID, so it is read from the form rather than written
        ' as a literal.
        Assert.Contains(String.Format("<input type=""text"" id=""{0}"" class=""input_str"" runat=""server"" />", objText.pobjCtrl.pstrID), strPage)
        Assert.Contains("<input type=""hidden"" id=""hdnDispDetail2_5"" runat=""server"" />", strPage)
        Assert.Contains("function mOpenCalendar(ctlDate, vstrArea) {" & Environment.NewLine, strPage)
        ' The page recalculates on load and on every change.
        Assert.Contains("window.onload = document.onchange = function () { mLoadCalculate(); };" & Environment.NewLine, strPage)
        Assert.Contains("strXml.AppendFormat(""<Title>{0}</Title>"", clsMethod.mGetXmlEncodeString(""""))", strPage)
        Assert.DoesNotContain("txtVFTitle", strPage)
        Assert.DoesNotContain("mLoadFormData(mintJobNo, mstrUserNo, mstrStage, Me, strErr) '", strPage)
        ' No marker starting with "[@" may remain, so every template placeholder has been filled
        ' in.
        Assert.DoesNotContain("[@", strPage)
    End Sub

    <Fact>
    Public Sub DateFunctionsOnlyWithDateControl()
        ' With no date control, the calendar and date-clear functions are left out, while the
        ' number check is still written.
        Dim strPage As String = File.ReadAllText(mGenerate(mCreateForm(False)))
        Assert.DoesNotContain("function mOpenCalendar", strPage)
        Assert.DoesNotContain("function mDateClear", strPage)
        Assert.Contains("function mCheckNumber(", strPage)
    End Sub

    <Fact>
    Public Sub ConfigReadsBackThrough003()
        ' The config is written beside the page, with ".Form.config" added to its file name.
        Dim objConfig = Mobile.clsMethod.mDeSerializeObjectXMLFile(Of Mobile.clsAdvFormDBAccess)(mGenerate(mCreateForm(True)) & ".Form.config")
        ' Substring(12) strips the 12-character "clsAdvFormat" prefix, leaving names such as Char
        ' or Numeric.
        Dim astrTable As String() = objConfig.paobjDBAssociation.Select(Function(p) String.Format("{0} {1} {2}:{3}", p.pstrTableName, p.penumDBTableType, p.pintBlockIndex, String.Concat(p.paobjItem.Select(
            Function(c) String.Format(" {0}|{1}|{2}|{3}|{4}|{5}", String.Join("/", c.pastrCtrlName), c.pstrColumnName, c.pstrTitleCtrlName, c.pobjFormat.GetType.Name.Substring(12), c.pstrInputStage, c.penumInputType))))).ToArray
        ' The radio buttons rdo008001 and rdo008002 share the column rdo008, and the generated
        ' total tal018 is stored in the main table at S1 with no label.
        Assert.Equal({"T_TRIP Main 0: txt002|txt002|tdLabel001|Char|S1|MustType txt004|txt004|tdLabel003|Numeric||OptionalType calc005|calc005|tdLabel003|Numeric||OptionalType" &
                      " chk007|chk007|tdLabel006|Check||OptionalType rdo008001/rdo008002|rdo008|tdLabel006|Normal||OptionalType date009|date009|tdLabel006|Date||OptionalType tal018|tal018||Numeric|S1|OptionalType",
                      "T_TRIP_D Detail 2: txtCol011|txtCol011|tdLabelCol010|Numeric|S1|OptionalType txtCol013|txtCol013|tdLabelCol012|Numeric|S1|OptionalType dcalCol015|dcalCol015|tdLabelCol014|Numeric|S1|OptionalType"}, astrTable)
        Dim objText = objConfig.paobjDBAssociation(0).paobjItem(0)
        ' The initial value set on the text control comes back as an applicant default of the
        ' user-name kind.
        Assert.Equal(FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyInitialType.UserName, CType(objText.pobjFormat.pobjDefaultValue, Mobile.clsAdvDefaultApplicantValue).penumApplyInitialType)
        Assert.Equal("ime-mode:active;", CType(objText.paobjHTMLCustom(0), Mobile.clsAdvHTMLCustomAttribute).pstrItem)
        ' Account calculations are listed before subtotals, and each item prints either its
        ' control ID or its fixed value.
        Assert.Equal({"clsAdvCalculateAccount calc005 txt004 MultipleType 1.1 EqualType", "clsAdvCalculateSubtotal dcalCol015 txtCol011 MultipleType txtCol013 EqualType"},
                     objConfig.paobjCalculateSetting.OfType(Of Mobile.clsAdvCalculateAccount).Select(Function(p) mCalcText(p, p.paobjCalcItem)).Concat(
                     objConfig.paobjCalculateSetting.OfType(Of Mobile.clsAdvCalculateSubtotal).Select(Function(p) mCalcText(p, p.paobjCalcItem))).ToArray)
        ' Single also asserts that there is exactly one summary.
        Dim objTotal = objConfig.paobjCalculateSetting.OfType(Of Mobile.clsAdvCalculateSummary).Single
        ' The blank-check function name carries the detail block's index, 2.
        Assert.Equal("tal018 dcalCol015 DetailBlankCheckBlock2", String.Join(" ", objTotal.pstrHTMLID, objTotal.pstrTargetHTMLControlID, objTotal.pstrDetailBlankCheckFunctionName))
    End Sub

    Private Shared Function mCalcText(ByVal vobjCalc As Mobile.clsAdvCalculateBase, ByVal vaobjItem As Mobile.clsAdvCalcItemBase()) As String
        ' TryCast with ?. yields Nothing for a fixed-value item, so If falls through to its
        ' number.
        Return vobjCalc.GetType.Name & " " & vobjCalc.pstrHTMLID & String.Concat(vaobjItem.Select(Function(p) " " & If(TryCast(p, Mobile.clsAdvCalcItemControl)?.pstrHTMLID, CType(p, Mobile.clsAdvCalcItemFixedValue).pdblFixedValue.ToString) & " " & p.penumCalcAccountType.ToString))
    End Function

    <Fact>
    Public Sub MobileDialogRefusesBadFormNumberAndMissingFolder()
        ' A form number with ".." is rejected before the confirmation, so only the error box
        ' appears.
        Assert.Equal({"フォーム番号にフォルダ名として使用できない文字が含まれています"}, mClickOK("A..B", Path.GetTempPath()))
        Assert.Equal({"出力先フォルダが存在しません"}, mClickOK("F01", Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())))
    End Sub

    <Fact>
    Public Sub MobileDialogStopsWhenLayoutNotRead()
        ' No layout row is registered for this form number: the dialog says it stopped, with the "not found" message
        Dim astrMessage As String() = mClickOK("NOLAYOUT", Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName)
        ' After the confirmation, a missing layout stops the run, and the second box joins the
        ' stop notice and the cause with a line feed.
        Assert.Equal(2, astrMessage.Length)
        Assert.Equal("モバイル用フォームを出力します。よろしいですか？", astrMessage(0))
        Assert.StartsWith("モバイル用フォーム出力処理を中止しました。" & vbLf, astrMessage(1))
        Assert.Contains("見つかりませんでした", astrMessage(1))
    End Sub

    ''' <summary>Clicks OK in the mobile page dialog for the form number and folder; returns the texts of the message boxes it shows.</summary>
    Private Shared Function mClickOK(ByVal vstrFormNo As String, ByVal vstrDir As String) As String()
        Using objDialog As New frmAdvMobileMain(vstrFormNo, "出張申請")
            ' The folder box is looked up recursively, because it may sit inside a nested
            ' container.
            objDialog.Controls.Find("txtOutDir", True)(0).Text = vstrDir
            ' The click handler is private, so it is called through reflection, with the dialog
            ' itself as the sender.
            Return mMessages(Sub() GetType(frmAdvMobileMain).GetMethod("cmdOK_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(objDialog, {objDialog, EventArgs.Empty}))
        End Using
    End Function

    ''' <summary>Runs the action; returns the texts of the message boxes it shows, each answered Yes at once.</summary>
    Friend Shared Function mMessages(ByVal vobjAction As Action) As String()
        Dim lstMessage As New List(Of String)
        ' A Windows Forms timer ticks on the UI thread, and a modal message box keeps pumping that
        ' thread's messages, so the handler runs while the box is open.
        Using objTimer As New Timer With {.Interval = 50}
            AddHandler objTimer.Tick, Sub()
                                          ' Message boxes are found by their form type's name, and
                                          ' their text is read from a private field through
                                          ' reflection.
                                          Dim objBox As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(p) p.GetType.Name = "MessageBoxForm")
                                          If objBox Is Nothing Then Return
                                          lstMessage.Add(CStr(objBox.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(objBox)))
                                          ' Setting DialogResult closes the box with Yes, so the
                                          ' action goes on and any next box is caught by a later
                                          ' tick.
                                          objBox.DialogResult = DialogResult.Yes
                                      End Sub
            objTimer.Start()
            ' The timer is disposed once the action returns, so only boxes shown during the action
            ' are collected, in the order they appeared.
            vobjAction()
        End Using
        Return lstMessage.ToArray
    End Function
End Class
