''' <summary>
''' Dialog that edits a text box's initial value, either as a fixed string or as an attribute of the
''' applicant pulled from workflow data. The caller sets pobjInitialValue (Nothing means fixed-value
''' mode) and pstrFixInitialValue before showing the form. On load, GetProperty copies them into the
''' radio buttons, combo box and text box, and mChangeGroupBox shows the matching group. On save,
''' SetProperty writes the controls back into those same two properties and pblnOK becomes True. The
''' display-label constants tie these together, because the combo box is read and written by label
''' text rather than by index.
''' </summary>
Public Class frmPE_TextBoxInitialValue
    ''' <summary>
    ''' Display labels for each applicant attribute. The same strings are the combo box items and
    ''' the keys that SetProperty and cmbApplyType_SelectedIndexChanged match on, so editing one
    ''' label changes the text shown and the matching at the same time.
    ''' </summary>
    Private Const ADV_EDIT_INITIALVALUE_APPLICNT_NUMBER As String = "申請者番号"
    Private Const ADV_EDIT_INITIALVALUE_APPLICNT_NAME As String = "申請者名"
    Private Const ADV_EDIT_INITIALVALUE_APPLICNT_SECTION_NUMBER As String = "申請者部署番号"
    Private Const ADV_EDIT_INITIALVALUE_APPLICNT_SECTION_NAME As String = "申請者部署名"
    Private Const ADV_EDIT_INITIALVALUE_APPLICNT_LOGINNAME As String = "申請者ログオン名"
    Private Const ADV_EDIT_INITIALVALUE_APPLICNT_MAILADDORESS As String = "申請者メールアドレス"
    Private Const ADV_EDIT_INITIALVALUE_APPLICNT_APPOINTMENTNAME As String = "申請者役職名"
    Private Const ADV_EDIT_INITIALVALUE_APPLICNT_USERCUSTOM1 As String = "申請者ユーザーカスタム属性１"
    Private Const ADV_EDIT_INITIALVALUE_APPLICNT_USERCUSTOM2 As String = "申請者ユーザーカスタム属性２"
    Private Const ADV_EDIT_INITIALVALUE_APPLICNT_USERCUSTOM3 As String = "申請者ユーザーカスタム属性３"
    Private Const ADV_EDIT_INITIALVALUE_APPLICNT_USERCUSTOM4 As String = "申請者ユーザーカスタム属性４"
    Private Const ADV_EDIT_INITIALVALUE_APPLICNT_USERCUSTOM5 As String = "申請者ユーザーカスタム属性５"

    ''' <summary>
    ''' Nothing means the text box uses a fixed value. Any object means the value comes from
    ''' applicant information.
    ''' </summary>
    Private _pobjInitialValue As AdvFormEditor.Entity.Control.Property.clsTextBoxInitialValue = Nothing
    ''' <summary>
    ''' Set to True only by btnSave_Click after SetProperty has run. Cancel leaves it as it was, and
    ''' Load does not reset it.
    ''' </summary>
    Private _pblnOK As Boolean
    Private _pstrFixInitialValue As String

    ''' <summary>
    ''' Maps a stored attribute type to the label this dialog shows for it, so other code can
    ''' display the same wording. Any value without a case, including future enum members, yields an
    ''' empty string.
    ''' </summary>
    Public Shared Function mGetApplyInitialDisplay(ByVal venumApplyInitialType As FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyInitialType) As String
        Select Case venumApplyInitialType
            Case FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyInitialType.UserNo
                Return ADV_EDIT_INITIALVALUE_APPLICNT_NUMBER
            Case FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyInitialType.UserName
                Return ADV_EDIT_INITIALVALUE_APPLICNT_NAME
            Case FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyInitialType.SectionNo
                Return ADV_EDIT_INITIALVALUE_APPLICNT_SECTION_NUMBER
            Case FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyInitialType.SectionName
                Return ADV_EDIT_INITIALVALUE_APPLICNT_SECTION_NAME
            Case FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyInitialType.LogonName
                Return ADV_EDIT_INITIALVALUE_APPLICNT_LOGINNAME
            Case FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyInitialType.MailAddress
                Return ADV_EDIT_INITIALVALUE_APPLICNT_MAILADDORESS
            Case FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyInitialType.AppointmentName
                Return ADV_EDIT_INITIALVALUE_APPLICNT_APPOINTMENTNAME
            Case FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyInitialType.UserCustom1
                Return ADV_EDIT_INITIALVALUE_APPLICNT_USERCUSTOM1
            Case FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyInitialType.UserCustom2
                Return ADV_EDIT_INITIALVALUE_APPLICNT_USERCUSTOM2
            Case FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyInitialType.UserCustom3
                Return ADV_EDIT_INITIALVALUE_APPLICNT_USERCUSTOM3
            Case FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyInitialType.UserCustom4
                Return ADV_EDIT_INITIALVALUE_APPLICNT_USERCUSTOM4
            Case FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyInitialType.UserCustom5
                Return ADV_EDIT_INITIALVALUE_APPLICNT_USERCUSTOM5
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Tells the caller whether the user confirmed. The other two properties should only be trusted
    ''' as edited output when this is True.
    ''' </summary>
    Public Property pblnOK() As Boolean
        Get
            Return _pblnOK
        End Get
        Set(ByVal value As Boolean)
            _pblnOK = value
        End Set
    End Property

    ''' <summary>
    ''' In/out value. It is read once by GetProperty during Load and replaced by SetProperty on
    ''' save: with a new object in apply mode, or with Nothing in fixed mode.
    ''' </summary>
    Public Property pobjInitialValue() As AdvFormEditor.Entity.Control.Property.clsTextBoxInitialValue
        Get
            Return _pobjInitialValue
        End Get
        Set(ByVal value As AdvFormEditor.Entity.Control.Property.clsTextBoxInitialValue)
            _pobjInitialValue = value
        End Set
    End Property

    ''' <summary>
    ''' Fixed initial text, shown in txtInitialValue when pobjInitialValue is Nothing. SetProperty
    ''' overwrites it only in fixed mode, so in apply mode the caller gets back whatever it passed
    ''' in.
    ''' </summary>
    Public Property pstrFixInitialValue() As String
        Get
            Return Me._pstrFixInitialValue
        End Get
        Set(ByVal value As String)
            Me._pstrFixInitialValue = value
        End Set
    End Property

    ''' <summary>
    ''' Location of grpApply, captured at load so both groups occupy the same spot and
    ''' mChangeGroupBox can swap them.
    ''' </summary>
    Private objGroupPoint As Point

    ''' <summary>
    ''' The order of steps matters. The combo box must be filled before GetProperty sets its Text to
    ''' a label, and GetProperty must run before mChangeGroupBox so the visible group follows the
    ''' loaded mode.
    ''' </summary>
    Private Sub frmPE_TextBoxInitialValue_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' grpFix is moved onto grpApply's position, so only one of the two can usefully be visible
        ' at a time.
        objGroupPoint = grpApply.Location
        grpFix.Location = objGroupPoint
        grpApply.Visible = False
        grpFix.Visible = False

        ' Defaults for the two option pairs. They only survive if the stored object lacks a
        ' matching enum value, or if the dialog opens in fixed mode.
        rdoApplyApplicnt.Checked = True
        rdoApplyAnotherSection.Checked = True

        ' Item order differs from the constant order, with the section entries placed last.
        ' Nothing depends on indexes except SelectedIndex = 0 below.
        cmbApplyType.Items.Add(ADV_EDIT_INITIALVALUE_APPLICNT_NUMBER)              '申請者番号
        cmbApplyType.Items.Add(ADV_EDIT_INITIALVALUE_APPLICNT_NAME)                '申請者名
        cmbApplyType.Items.Add(ADV_EDIT_INITIALVALUE_APPLICNT_LOGINNAME)           '申請者ログオン名
        cmbApplyType.Items.Add(ADV_EDIT_INITIALVALUE_APPLICNT_MAILADDORESS)        '申請者メールアドレス
        cmbApplyType.Items.Add(ADV_EDIT_INITIALVALUE_APPLICNT_APPOINTMENTNAME)     '申請者役職名
        cmbApplyType.Items.Add(ADV_EDIT_INITIALVALUE_APPLICNT_USERCUSTOM1)         '申請者ユーザーカスタム属性1
        cmbApplyType.Items.Add(ADV_EDIT_INITIALVALUE_APPLICNT_USERCUSTOM2)         '申請者ユーザーカスタム属性2
        cmbApplyType.Items.Add(ADV_EDIT_INITIALVALUE_APPLICNT_USERCUSTOM3)         '申請者ユーザーカスタム属性3
        cmbApplyType.Items.Add(ADV_EDIT_INITIALVALUE_APPLICNT_USERCUSTOM4)         '申請者ユーザーカスタム属性4
        cmbApplyType.Items.Add(ADV_EDIT_INITIALVALUE_APPLICNT_USERCUSTOM5)         '申請者ユーザーカスタム属性5
        cmbApplyType.Items.Add(ADV_EDIT_INITIALVALUE_APPLICNT_SECTION_NUMBER)      '申請者部署コード
        cmbApplyType.Items.Add(ADV_EDIT_INITIALVALUE_APPLICNT_SECTION_NAME)    '申請者部署名称

        ' Selecting the first item (applicant number) raises SelectedIndexChanged, which disables
        ' grpApplyAnotherSection until a section type is chosen.
        cmbApplyType.SelectedIndex = 0

        Me.GetProperty()

        mChangeGroupBox()
    End Sub

    ''' <summary>
    ''' Pushes the incoming properties into the controls. Nothing selects fixed mode and loads
    ''' pstrFixInitialValue into the text box; otherwise apply mode is chosen and each enum is
    ''' translated to its control.
    ''' </summary>
    Private Sub GetProperty()
        If pobjInitialValue Is Nothing Then
            Me.rdoFixValue.Checked = True
            Me.txtInitialValue.Text = MyClass.pstrFixInitialValue
            Return
        End If

        rdoApplyInfo.Checked = True

        ' Setting Text to a label that exists in the list selects that item, which also refreshes
        ' the enabled state of the section group. An enum value with no case leaves the first item
        ' from Load selected.
        Select Case pobjInitialValue.penumApplyInitialType
            Case FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyInitialType.UserNo
                Me.cmbApplyType.Text = ADV_EDIT_INITIALVALUE_APPLICNT_NUMBER                              '申請者番号
            Case FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyInitialType.UserName
                Me.cmbApplyType.Text = ADV_EDIT_INITIALVALUE_APPLICNT_NAME                              '申請者名
            Case FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyInitialType.LogonName
                Me.cmbApplyType.Text = ADV_EDIT_INITIALVALUE_APPLICNT_LOGINNAME                             '申請者ログオン名
            Case FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyInitialType.MailAddress
                Me.cmbApplyType.Text = ADV_EDIT_INITIALVALUE_APPLICNT_MAILADDORESS                          '申請者メールアドレス
            Case FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyInitialType.AppointmentName
                Me.cmbApplyType.Text = ADV_EDIT_INITIALVALUE_APPLICNT_APPOINTMENTNAME                        '申請者役職名
            Case FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyInitialType.UserCustom1
                Me.cmbApplyType.Text = ADV_EDIT_INITIALVALUE_APPLICNT_USERCUSTOM1                             '申請者ユーザーカスタム属性1
            Case FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyInitialType.UserCustom2
                Me.cmbApplyType.Text = ADV_EDIT_INITIALVALUE_APPLICNT_USERCUSTOM2                             '申請者ユーザーカスタム属性2
            Case FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyInitialType.UserCustom3
                Me.cmbApplyType.Text = ADV_EDIT_INITIALVALUE_APPLICNT_USERCUSTOM3                             '申請者ユーザーカスタム属性3
            Case FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyInitialType.UserCustom4
                Me.cmbApplyType.Text = ADV_EDIT_INITIALVALUE_APPLICNT_USERCUSTOM4                             '申請者ユーザーカスタム属性4
            Case FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyInitialType.UserCustom5
                Me.cmbApplyType.Text = ADV_EDIT_INITIALVALUE_APPLICNT_USERCUSTOM5                             '申請者ユーザーカスタム属性5
            Case FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyInitialType.SectionNo
                Me.cmbApplyType.Text = ADV_EDIT_INITIALVALUE_APPLICNT_SECTION_NUMBER                        '申請者部署コード
            Case FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyInitialType.SectionName
                Me.cmbApplyType.Text = ADV_EDIT_INITIALVALUE_APPLICNT_SECTION_NAME                        '申請者部署名称
        End Select

        ' A value matching neither case keeps the Applicant default set in Load.
        Select Case pobjInitialValue.penumApplyAgentType
            Case FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyAgentType.Applicant
                Me.rdoApplyApplicnt.Checked = True                        '本来の申請者の情報を表示
            Case FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyAgentType.Agent
                Me.rdoApplyAgentUser.Checked = True                       '代理申請者の情報を表示
        End Select

        ' A value matching neither case keeps the Another default set in Load.
        Select Case pobjInitialValue.penumApplySectionChange
            Case FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplySectionChange.Original
                Me.rdoApplyOriginalSection.Checked = True                  '本来の部署情報を表示
            Case FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplySectionChange.Another
                Me.rdoApplyAnotherSection.Checked = True                   '変更された部署情報を表示
        End Select

    End Sub

    ''' <summary>
    ''' Hides both groups first, so that if neither mode radio is checked, nothing is shown.
    ''' </summary>
    Private Sub mChangeGroupBox()
        grpApply.Visible = False
        grpFix.Visible = False

        If rdoApplyInfo.Checked = True Then
            grpApply.Visible = True
        ElseIf rdoFixValue.Checked = True Then
            grpFix.Visible = True
        End If

    End Sub
    ''' <summary>
    ''' Reverse of GetProperty: it reads the controls back into the properties. Fixed mode is
    ''' encoded by setting pobjInitialValue to Nothing, which is exactly the test GetProperty uses
    ''' on the next open.
    ''' </summary>
    Private Sub SetProperty()

        If rdoFixValue.Checked Then
            MyClass.pstrFixInitialValue = txtInitialValue.Text
            Me.pobjInitialValue = Nothing
            Return
        End If

        ' If neither mode radio is checked, both properties are left untouched.
        If rdoApplyInfo.Checked = False Then
            Return
        End If

        ' A fresh object is built rather than editing the one passed in, so the caller's original
        ' instance is not modified.
        Me.pobjInitialValue = New AdvFormEditor.Entity.Control.Property.clsTextBoxInitialValue


        ' Matching is on the combo's display text. Text that equals no label leaves
        ' penumApplyInitialType at the new object's default.
        Select Case cmbApplyType.Text
            Case ADV_EDIT_INITIALVALUE_APPLICNT_NUMBER                              '申請者番号
                pobjInitialValue.penumApplyInitialType = FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyInitialType.UserNo
            Case ADV_EDIT_INITIALVALUE_APPLICNT_NAME                              '申請者名
                pobjInitialValue.penumApplyInitialType = FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyInitialType.UserName
            Case ADV_EDIT_INITIALVALUE_APPLICNT_LOGINNAME                              '申請者ログオン名
                pobjInitialValue.penumApplyInitialType = FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyInitialType.LogonName
            Case ADV_EDIT_INITIALVALUE_APPLICNT_MAILADDORESS                              '申請者メールアドレス
                pobjInitialValue.penumApplyInitialType = FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyInitialType.MailAddress
            Case ADV_EDIT_INITIALVALUE_APPLICNT_APPOINTMENTNAME                              '申請者役職名
                pobjInitialValue.penumApplyInitialType = FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyInitialType.AppointmentName
            Case ADV_EDIT_INITIALVALUE_APPLICNT_USERCUSTOM1                              '申請者ユーザーカスタム属性1
                pobjInitialValue.penumApplyInitialType = FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyInitialType.UserCustom1
            Case ADV_EDIT_INITIALVALUE_APPLICNT_USERCUSTOM2                              '申請者ユーザーカスタム属性2
                pobjInitialValue.penumApplyInitialType = FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyInitialType.UserCustom2
            Case ADV_EDIT_INITIALVALUE_APPLICNT_USERCUSTOM3                              '申請者ユーザーカスタム属性3
                pobjInitialValue.penumApplyInitialType = FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyInitialType.UserCustom3
            Case ADV_EDIT_INITIALVALUE_APPLICNT_USERCUSTOM4                              '申請者ユーザーカスタム属性4
                pobjInitialValue.penumApplyInitialType = FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyInitialType.UserCustom4
            Case ADV_EDIT_INITIALVALUE_APPLICNT_USERCUSTOM5                              '申請者ユーザーカスタム属性5
                pobjInitialValue.penumApplyInitialType = FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyInitialType.UserCustom5
            Case ADV_EDIT_INITIALVALUE_APPLICNT_SECTION_NUMBER                              '申請者部署コード
                pobjInitialValue.penumApplyInitialType = FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyInitialType.SectionNo
            Case ADV_EDIT_INITIALVALUE_APPLICNT_SECTION_NAME                              '申請者部署名称
                pobjInitialValue.penumApplyInitialType = FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyInitialType.SectionName
        End Select

        ' Agent and section options are stored even when the section group is disabled, so a
        ' non-section type still records the radio state, such as Another from Load.
        If rdoApplyApplicnt.Checked Then
            pobjInitialValue.penumApplyAgentType = FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyAgentType.Applicant
        ElseIf rdoApplyAgentUser.Checked Then
            pobjInitialValue.penumApplyAgentType = FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyAgentType.Agent
        End If

        If rdoApplyOriginalSection.Checked Then
            pobjInitialValue.penumApplySectionChange = FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplySectionChange.Original
        ElseIf rdoApplyAnotherSection.Checked Then
            pobjInitialValue.penumApplySectionChange = FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplySectionChange.Another
        End If

    End Sub
    ''' <summary>
    ''' Returns True for every input and leaves rstrMes unchanged, so btnSave_Click always goes on
    ''' to SetProperty.
    ''' </summary>
    Private Function InputCheck(ByRef rstrMes As String) As Boolean
        Return True
    End Function
    ''' <summary>
    ''' pblnOK is set only after SetProperty succeeds, so a caller that sees True also sees the
    ''' updated properties.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim strMes As String = ""

        If InputCheck(strMes) = False Then
            '入力チェックエラー
            basAdvEditCommon.basWfs_CommonErrMsg(strMes)
            Exit Sub
        End If

        SetProperty()
        _pblnOK = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes without calling SetProperty, so the properties keep the values the caller supplied.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Switching between the two mode radios raises both CheckedChanged handlers. mChangeGroupBox
    ''' recomputes visibility from scratch, so running it twice is harmless.
    ''' </summary>
    Private Sub rdoFixValue_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoFixValue.CheckedChanged
        mChangeGroupBox()
    End Sub


    Private Sub rdoApplyInfo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoApplyInfo.CheckedChanged
        mChangeGroupBox()

    End Sub

    ''' <summary>
    ''' Choosing whether to use the changed section only matters for the section number and section
    ''' name attributes. For every other attribute the group is disabled, though its radio state is
    ''' still saved.
    ''' </summary>
    Private Sub cmbApplyType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbApplyType.SelectedIndexChanged

        Select Case cmbApplyType.Text
            Case ADV_EDIT_INITIALVALUE_APPLICNT_SECTION_NUMBER                              '申請者部署番号
                grpApplyAnotherSection.Enabled = True
            Case ADV_EDIT_INITIALVALUE_APPLICNT_SECTION_NAME                              '申請者部署名
                grpApplyAnotherSection.Enabled = True
            Case Else
                grpApplyAnotherSection.Enabled = False
        End Select

    End Sub


End Class
