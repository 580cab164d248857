' Holds the serializable base for field-format objects that move values into ASP.NET HTML controls
' and describe them to the browser. The value path goes through the public mFormatChangeSet
' overloads: they resolve control names, with an optional detail-row suffix, into a control array.
' They then hand that array to the private overload, which picks a branch by the first control's
' type name and writes mFormatChange's result. The page-level mSetReadWriteState and
' mSetReadOnlyState overloads find controls by name or by row and pass each one to their
' per-control overload, and penumAttributeAdd set to Manual stops them first. The three script
' functions return JavaScript fragments that check required input and detect filled detail rows on
' the client.
#Region "Imports"
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Xml.Serialization
#End Region

''' <summary>
''' XmlSerializer only knows the derived types listed here when a clsAdvFormatBase-typed member is
''' serialized or read back, so any new subclass stored through a base reference must be added to
''' this list.
''' </summary>
<Serializable()> _
<XmlInclude(GetType(clsAdvFormatChar))> _
<XmlInclude(GetType(clsAdvFormatNormal))> _
<XmlInclude(GetType(clsAdvFormatNumeric))> _
<XmlInclude(GetType(clsAdvFormatDate))> _
<XmlInclude(GetType(clsAdvFormatCheck))> _
<XmlInclude(GetType(clsAdvFormatJobNo))> _
<XmlInclude(GetType(clsAdvFormatDropDownList))> _
<XmlInclude(GetType(clsAdvFormatMaster))> _
<XmlInclude(GetType(clsAdvFormatTransfer))> _
Public MustInherit Class clsAdvFormatBase

#Region "フィールド"

    ''' <summary>
    ''' Defaults to Auto; when set to Manual, the page-level mSetReadWriteState and
    ''' mSetReadOnlyState overloads return before touching any control.
    ''' </summary>
    Private _penumAttributeAdd As clsDefinition.enumAttributeAdd = clsDefinition.enumAttributeAdd.Auto
    ''' <summary>
    ''' Only reached here through pobjDefaultValue; no method in this class reads it.
    ''' </summary>
    Private _pobjDefaultValue As clsAdvDefaultBase

#End Region

#Region "プロパティ"

    ''' <summary>
    ''' 自動、手動の区別
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property penumAttributeAdd() As clsDefinition.enumAttributeAdd
        Get
            Return Me._penumAttributeAdd
        End Get
        Set(ByVal value As clsDefinition.enumAttributeAdd)
            Me._penumAttributeAdd = value
        End Set
    End Property

    ''' <summary>
    ''' デフォルト値
    ''' </summary>
    ''' <remarks></remarks>
    Public Property pobjDefaultValue() As clsAdvDefaultBase
        Get
            Return _pobjDefaultValue
        End Get
        Set(ByVal value As clsAdvDefaultBase)
            _pobjDefaultValue = value
        End Set
    End Property

#End Region

#Region "メソッド"

#Region "各クラスで実装するメソッド"

    ''' <summary>
    ''' フォーマット変換処理
    ''' </summary>
    ''' <param name="vstrTarget"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function mFormatChange(ByVal vstrTarget As String) As String
        ' The base conversion hands the text back unchanged and subclasses override it; a Nothing
        ' argument raises NullReferenceException on ToString.
        Return vstrTarget.ToString
    End Function

    ''' <summary>
    ''' フォーマット変換処理
    ''' </summary>
    ''' <param name="vstrTarget"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Sub mFormatChangeSet(ByRef robjForm As System.Web.UI.HtmlControls.HtmlForm, ByVal vastrControlName() As String, ByVal vstrValue As String)

        ' Collects the found controls in name order through clsMethod.mArrayAdd; the private
        ' overload reads entry 0, and all entries for radio buttons.
        Dim aobjContentControls() As Control = Nothing
        Dim strControlName As String
        Dim strTemp As String
        For Each strControlName In vastrControlName
            strTemp = strControlName

            ' Types are compared by Name, so only an exact clsAdvFormatDate writes to the
            ' "_result" control, e.g. "txtDate" becomes "txtDate_result"; a further subclass of it
            ' would not match.
            If Me.GetType.Name = GetType(clsAdvFormatDate).Name Then
                strTemp &= "_result"
            ElseIf Me.GetType.Name = GetType(clsAdvFormatDropDownList).Name AndAlso CType(Me, clsAdvFormatDropDownList).penumDropDownListType = clsDefinition.enumDropDownListType.MasterType Then
                ' マスタタイプだったらselectに追加
                Dim objSelect As HtmlSelect = robjForm.FindControl(strTemp)
                ' For a master-type dropdown the value is first added as an option, so the later
                ' HtmlSelect.Value assignment can find an item to select.
                If Not objSelect Is Nothing Then
                    objSelect.Items.Add(vstrValue)
                End If
            End If

            'コントロールを追加
            clsMethod.mArrayAdd(aobjContentControls, robjForm.FindControl(strTemp))
        Next

        '値の設定処理へ()
        mFormatChangeSet(aobjContentControls, vstrValue)

    End Sub

    ''' <summary>
    ''' Detail-row variant: returns False and writes nothing as soon as a name does not resolve, and
    ''' True only after every name resolved and the value was written.
    ''' </summary>
    Public Function mFormatChangeSet(ByRef robjForm As System.Web.UI.HtmlControls.HtmlForm, ByVal vastrControlName() As String, ByVal vstrValue As String, ByVal vstrDetailCountFormat As String, ByVal vintIndex As Integer) As Boolean

        '返り値
        Dim blnResult As Boolean = True

        Dim aobjContentControls() As Control = Nothing
        Dim strTemp As String
        Dim objControl As Control
        For Each strControlName In vastrControlName

            ' Reset on every pass so the Nothing check below reflects only this name's lookup.
            objControl = Nothing
            ' A name with a "{0}" placeholder gets the row suffix spliced in, e.g. "rdo{0}A" with
            ' format "{0:00}" and index 3 gives "rdo_03A"; because the test is > 0, a name that
            ' begins with "{0}" takes the Else branch instead.
            If strControlName.IndexOf("{0}") > 0 Then
                objControl = robjForm.FindControl(String.Format(strControlName, "_" & String.Format(vstrDetailCountFormat, vintIndex)))
                clsMethod.mArrayAdd(aobjContentControls, objControl)
            Else
                ' A plain name gets the suffix appended, e.g. "txtQty" with format "{0:00}" and
                ' index 3 gives "txtQty_03".
                strTemp = strControlName & "_" & String.Format(vstrDetailCountFormat, vintIndex)
                ' The date suffix follows the row suffix, giving names such as
                ' "txtDate_03_result".
                If Me.GetType.Name = GetType(clsAdvFormatDate).Name Then
                    strTemp &= "_result"
                ElseIf Me.GetType.Name = GetType(clsAdvFormatDropDownList).Name AndAlso CType(Me, clsAdvFormatDropDownList).penumDropDownListType = clsDefinition.enumDropDownListType.MasterType Then
                    ' マスタタイプだったらselectに追加
                    Dim objSelect As HtmlSelect = robjForm.FindControl(strTemp)
                    ' Same as the single-form case: the option is added before the value is set,
                    ' so the select can show it.
                    If Not objSelect Is Nothing Then
                        objSelect.Items.Add(vstrValue)
                    End If
                End If

                'コントロールを追加
                objControl = robjForm.FindControl(strTemp)

                clsMethod.mArrayAdd(aobjContentControls, objControl)
            End If

            'コントロールがなかった場合は自動生成されたコントロールではないので値を入れずに終了
            If objControl Is Nothing Then
                ' Controls found for earlier names are left untouched when a later name is
                ' missing.
                Return False
            End If
        Next

        '値の設定処理へ()
        mFormatChangeSet(aobjContentControls, vstrValue)

        ' Reached only when every name produced a control.
        Return True
    End Function

    ''' <summary>
    ''' Callers must supply at least one name; with an empty list the array stays Nothing and
    ''' indexing it throws. Branches match the runtime type name exactly, so other control types are
    ''' skipped silently.
    ''' </summary>
    Private Sub mFormatChangeSet(ByRef raobjControl() As Control, ByVal vstrValue As String)
        If raobjControl(0) Is Nothing Then Exit Sub

        ' Controlの種類によって分岐()
        Select Case raobjControl(0).GetType.Name
            ' Text-like controls receive the converted value; only HtmlSelect below takes the raw
            ' value.
            Case "HtmlInputText"
                Dim objControl As HtmlInputText = raobjControl(0)
                objControl.Value = mFormatChange(vstrValue).ToString
            Case "HtmlGenericControl"
                Dim objControl As HtmlGenericControl = raobjControl(0)
                objControl.InnerText = mFormatChange(vstrValue).ToString
            Case "HtmlInputHidden"
                Dim objControl As HtmlInputHidden = raobjControl(0)
                objControl.Value = mFormatChange(vstrValue).ToString
            Case "HtmlTextArea"
                Dim objControl As HtmlTextArea = raobjControl(0)
                objControl.Value = mFormatChange(vstrValue).ToString
            Case "HtmlInputCheckBox"
                Dim objControl As HtmlInputCheckBox = raobjControl(0)
                ' A checkbox is checked only when the converted value equals its own Value
                ' attribute, e.g. value "1" against Value "1".
                If mFormatChange(vstrValue).ToString = objControl.Value Then
                    objControl.Checked = True
                Else
                    objControl.Checked = False
                End If
            Case "HtmlSelect"
                Dim objControl As HtmlSelect = raobjControl(0)
                ' The raw value is used so it matches the option text added for master-type
                ' dropdowns.
                objControl.Value = vstrValue
            Case "HtmlInputRadioButton"
                ' Every collected control is cast to HtmlInputRadioButton; the one whose Value
                ' matches is checked and the others are cleared, so one group can be passed
                ' through several names.
                For Each objControl As HtmlInputRadioButton In raobjControl
                    If objControl.Value = mFormatChange(vstrValue) Then
                        objControl.Checked = True
                    Else
                        objControl.Checked = False
                    End If
                Next
        End Select
    End Sub

    ''' <summary>
    ''' Readonly設定
    ''' </summary>
    ''' <param name="robjPage"></param>
    ''' <remarks></remarks>
    Public Overridable Sub mSetReadWriteState(ByRef robjPage As System.Web.UI.Page, ByVal vblnIsReadOnly As Boolean, ByVal venumInputType As clsDefinition.enumInputType, ByVal vstrCtrlName As String)

        ' Single-control page variant: it finds the control by its exact ID and calls the
        ' per-control overload with no row data.
        If String.IsNullOrEmpty(vstrCtrlName) Then Exit Sub

        '手動設定の場合はなにもしない
        If Me.penumAttributeAdd = clsDefinition.enumAttributeAdd.Manual Then
            Exit Sub
        End If

        'Controlを取得()
        Dim objForm As HtmlForm = robjPage.Form
        Dim objTargetControl As Control = objForm.FindControl(vstrCtrlName)
        If Not objTargetControl Is Nothing Then
            mSetReadWriteState(objTargetControl, vblnIsReadOnly, venumInputType, Nothing, Nothing)
        End If

        '必須マーク()
        Dim objLabel As HtmlGenericControl = objForm.FindControl("lbl" & vstrCtrlName)
        ' The "lbl"-prefixed label is hidden only when the field is editable; in read-only mode it
        ' keeps its current visibility.
        If Not objLabel Is Nothing AndAlso vblnIsReadOnly = False Then
            objLabel.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Row variant: walks rows from 1 up to vintLoopMax; a vintLoopMax of 0 or less does nothing.
    ''' </summary>
    Public Overridable Sub mSetReadWriteState(ByRef robjPage As System.Web.UI.Page, ByVal vblnIsReadOnly As Boolean, ByVal venumInputType As clsDefinition.enumInputType, ByVal vstrCtrlName As String, ByVal vstrDetailCountFormat As String, ByVal vintLoopMax As Integer)

        If String.IsNullOrEmpty(vstrCtrlName) Then Exit Sub

        '手動設定の場合はなにもしない
        If Me.penumAttributeAdd = clsDefinition.enumAttributeAdd.Manual Then
            Exit Sub
        End If

        Dim objForm As HtmlForm = robjPage.Form

        'Controlを取得()
        For intIndex As Integer = 1 To vintLoopMax
            ' Row control IDs are name, underscore, formatted index, e.g. "txtQty" with "{0:00}"
            ' and row 1 gives "txtQty_01".
            Dim objTargetControl As Control = objForm.FindControl(String.Format("{0}_{1}", vstrCtrlName, String.Format(vstrDetailCountFormat, intIndex)))

            ' Stops at the first missing row, so rows must be numbered without gaps from 1.
            If objTargetControl Is Nothing Then Exit For

            mSetReadWriteState(objTargetControl, vblnIsReadOnly, venumInputType, vstrDetailCountFormat, intIndex)

            '必須マーク()
            Dim objLabel As HtmlGenericControl = objForm.FindControl("lbl" & String.Format("{0}_{1}", vstrCtrlName, String.Format(vstrDetailCountFormat, intIndex)))
            If Not objLabel Is Nothing AndAlso vblnIsReadOnly = False Then
                objLabel.Visible = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns at once for read-only; for editable controls every listed case is empty, so the base
    ''' does nothing and subclasses supply any behaviour.
    ''' </summary>
    Public Overridable Sub mSetReadWriteState(ByRef robjControl As Control, ByVal vblnIsReadOnly As Boolean, ByVal venumInputType As clsDefinition.enumInputType, ByVal vstrDetailCountFormat As String, ByVal vintIndex As Integer?)

        If vblnIsReadOnly Then Exit Sub '読み専の判断は別所でしてください

        Select Case robjControl.GetType.Name
            Case "HtmlInputText"

            Case "HtmlInputHidden"

            Case "HtmlTextArea"

            Case "HtmlInputCheckBox"

            Case "HtmlSelect"

            Case "HtmlInputRadioButton"

        End Select
    End Sub


    ''' <summary>
    ''' Readonly設定
    ''' </summary>
    ''' <param name="robjPage"></param>
    ''' <remarks></remarks>
    Public Overridable Sub mSetReadOnlyState(ByRef robjPage As System.Web.UI.Page, ByVal vblnIsReadOnly As Boolean, ByVal venumInputType As clsDefinition.enumInputType, ByVal vstrCtrlName As String)

        If String.IsNullOrEmpty(vstrCtrlName) Then Exit Sub

        '手動設定の場合はなにもしない
        If Me.penumAttributeAdd = clsDefinition.enumAttributeAdd.Manual Then
            Exit Sub
        End If

        Dim objForm As HtmlForm = robjPage.Form

        ' Any exception is swallowed, including the NullReferenceException raised when the name is
        ' not found and read-only is True.
        Try
            'Controlを取得()
            mSetReadOnlyState(objForm.FindControl(vstrCtrlName), vblnIsReadOnly, venumInputType)
        Catch ex As Exception
        End Try
    End Sub

    Public Overridable Sub mSetReadOnlyState(ByRef robjPage As System.Web.UI.Page, ByVal vblnIsReadOnly As Boolean, ByVal venumInputType As clsDefinition.enumInputType, ByVal vstrCtrlName As String, ByVal vstrDetailCountFormat As String, ByVal vintLoopMax As Integer)

        If String.IsNullOrEmpty(vstrCtrlName) Then Exit Sub

        '手動設定の場合はなにもしない
        If Me.penumAttributeAdd = clsDefinition.enumAttributeAdd.Manual Then
            Exit Sub
        End If

        Dim objForm As HtmlForm = robjPage.Form

        'Controlを取得()
        For intIndex As Integer = 1 To vintLoopMax

            Dim objTargetControl As Control
            ' Unlike mFormatChangeSet, this tests for -1, so a name that starts with "{0}" is
            ' treated as a placeholder here.
            If vstrCtrlName.IndexOf("{0}") = -1 Then
                objTargetControl = objForm.FindControl(String.Format("{0}_{1}", vstrCtrlName, String.Format(vstrDetailCountFormat, intIndex)))
            Else
                objTargetControl = objForm.FindControl(String.Format(vstrCtrlName, "_" & String.Format(vstrDetailCountFormat, intIndex)))
            End If

            ' Ends the walk at the first missing row, as in mSetReadWriteState.
            If objTargetControl Is Nothing Then Exit For

            mSetReadOnlyState(objTargetControl, vblnIsReadOnly, venumInputType)
        Next
    End Sub

    Public Overridable Sub mSetReadOnlyState(ByRef robjControl As Control, ByVal vblnIsReadOnly As Boolean, ByVal venumInputType As clsDefinition.enumInputType)

        ' Acts only in read-only mode, and only for the exact type names below.
        If vblnIsReadOnly = False Then Exit Sub '読み専の判断は別所でしてください

        Select Case robjControl.GetType.Name
            Case "HtmlInputText"
                Dim objControl As HtmlInputText = robjControl
                ' Text-like inputs are hidden with display:none rather than disabled, so their
                ' values are still posted.
                objControl.Style.Add("display", "none")
            ' Hidden inputs need no change.
            Case "HtmlInputHidden"
            Case "HtmlGenericControl"
                Dim objControl As HtmlGenericControl = robjControl
                objControl.Style.Add("display", "none")
            Case "HtmlTextArea"
                Dim objControl As HtmlTextArea = robjControl
                objControl.Style.Add("display", "none")
            Case "HtmlInputCheckBox"
                Dim objControl As HtmlInputCheckBox = robjControl
                ' Browsers do not submit disabled inputs, so only an unchecked box is disabled; a
                ' checked one stays enabled to keep posting its value.
                If objControl.Checked = False Then
                    objControl.Attributes.Add("disabled", "true")
                Else
                    ' Re-checks the box on every click, e.g. ID "chkA" gives
                    ' "frmFormData.chkA.checked = true;"; this relies on the client form being
                    ' named frmFormData.
                    clsMethod.mHTMLAttributeAdd(objControl, "onclick", String.Format("frmFormData.{0}.checked = true;", objControl.ID))

                End If

            Case "HtmlSelect"
                Dim objControl As HtmlSelect = robjControl
                objControl.Style.Add("display", "none")
            Case "HtmlInputRadioButton"
                Dim objControl As HtmlInputRadioButton = robjControl
                ' As with checkboxes, a checked radio stays enabled so its value is still posted.
                If objControl.Checked = False Then
                    objControl.Attributes.Add("disabled", "true")
                End If
        End Select
    End Sub

    ''' <summary>
    ''' メインスクリプトでのチェックスクリプト作成
    ''' </summary>
    ''' <param name="robjControl"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function mCreateClientCheckScriptMain(ByVal vstrTab As String, ByVal vastrCtrlName() As String, ByVal vstrTitle As String, ByVal vblnIsReadOnly As Boolean, ByRef robjControl As HtmlControl, ByVal venumInputType As clsDefinition.enumInputType) As String
        ' Returns an empty string in read-only mode. Only MustType on a textarea, select or radio
        ' emits code. The fragment assumes vintMode, strMeg and ctlError exist in the enclosing
        ' JavaScript function; returning false ends that check.
        If vblnIsReadOnly Then Return ""
        Dim objCheckScript As New System.Text.StringBuilder

        Select Case robjControl.GetType.Name
            Case "HtmlInputText"

            Case "HtmlInputHidden"

            Case "HtmlTextArea"
                Select Case venumInputType
                    Case clsDefinition.enumInputType.MustType
                        ' vintMode 0 gates the check; the title has its line breaks removed so the
                        ' JavaScript string literal stays on one line.
                        objCheckScript.AppendLine(vstrTab & String.Format("if (vintMode == 0 && frmFormData.{0}.value == """" )", vastrCtrlName(0)))
                        objCheckScript.AppendLine(vstrTab & "{")
                        objCheckScript.AppendLine(vstrTab & vbTab & String.Format("strMeg = ""{0}は省略できません"";", vstrTitle.Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "")))
                        objCheckScript.AppendLine(vstrTab & vbTab & String.Format("ctlError = frmFormData.{0};", vastrCtrlName(0)))
                        objCheckScript.AppendLine(vstrTab & vbTab & "return false;")
                        objCheckScript.AppendLine(vstrTab & "}")
                End Select
            Case "HtmlSelect"
                Dim objControl As HtmlSelect = robjControl
                Select Case venumInputType
                    Case clsDefinition.enumInputType.MustType
                        ' Example for "selA" titled "Name": if(vintMode == 0 &&
                        ' frmFormData.selA.value == "" ) sets strMeg to "Nameは省略できません" and
                        ' ctlError to frmFormData.selA.
                        objCheckScript.AppendLine(vstrTab & String.Format("if(vintMode == 0 && frmFormData.{0}.value == """" )", vastrCtrlName(0)))
                        objCheckScript.AppendLine(vstrTab & "{")
                        objCheckScript.AppendLine(vstrTab & vbTab & String.Format("strMeg = ""{0}は省略できません"";", vstrTitle.Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "")))
                        objCheckScript.AppendLine(vstrTab & vbTab & String.Format("ctlError = frmFormData.{0};", vastrCtrlName(0)))
                        objCheckScript.AppendLine(vstrTab & vbTab & "return false;")
                        objCheckScript.AppendLine(vstrTab & "}")
                End Select
            Case "HtmlInputRadioButton"
                Select Case venumInputType
                    Case clsDefinition.enumInputType.MustType
                        Dim objControl As HtmlInputRadioButton = robjControl
                        ' The condition ANDs every name, so the error fires only when no radio in
                        ' the group is checked, e.g. "&& frmFormData.r1.checked == false &&
                        ' frmFormData.r2.checked == false".
                        objCheckScript.Append(vstrTab & "if (vintMode == 0 ")
                        For Each strName As String In vastrCtrlName
                            objCheckScript.Append(String.Format("&& frmFormData.{0}.checked == false ", strName))
                        Next
                        objCheckScript.AppendLine(")")
                        objCheckScript.AppendLine(vstrTab & "{")
                        objCheckScript.AppendLine(vstrTab & vbTab & String.Format("strMeg = ""{0}は省略できません"";", vstrTitle.Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "")))
                        ' The error focus always goes to the first name in the group.
                        objCheckScript.AppendLine(vstrTab & vbTab & String.Format("ctlError = frmFormData.{0};", vastrCtrlName(0)))
                        objCheckScript.AppendLine(vstrTab & vbTab & "return false;")
                        objCheckScript.AppendLine(vstrTab & "}")
                End Select
        End Select

        Return objCheckScript.ToString
    End Function

    ''' <summary>
    ''' キャリー詳細でのチェックスクリプト作成
    ''' </summary>
    ''' <param name="robjControl"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function mCreateClientCheckScriptDetail(ByVal vstrTab As String, ByVal vastrCtrlName() As String, ByVal vstrTitle As String, ByVal vblnIsReadOnly As Boolean, ByRef robjControl As HtmlControl, ByVal venumInputType As clsDefinition.enumInputType) As String
        ' Detail-row version: element names are built in JavaScript from the name, "_" and the raw
        ' intIndex, e.g. frmFormData.elements("txtMemo_" + intIndex), with no server-side row
        ' format applied.
        If vblnIsReadOnly Then Return ""
        Dim objCheckScript As New System.Text.StringBuilder

        Select Case robjControl.GetType.Name
            Case "HtmlInputText"

            Case "HtmlInputHidden"

            Case "HtmlTextArea"
                Select Case venumInputType
                    Case clsDefinition.enumInputType.MustType
                        objCheckScript.AppendLine(vstrTab & String.Format("if (vintMode == 0 && frmFormData.elements(""{0}_"" + intIndex).value == """" )", vastrCtrlName(0)))
                        objCheckScript.AppendLine(vstrTab & "{")
                        objCheckScript.AppendLine(vstrTab & vbTab & String.Format("strMeg = ""{0}は省略できません"";", vstrTitle.Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "")))
                        objCheckScript.AppendLine(vstrTab & vbTab & String.Format("ctlError = frmFormData.elements(""{0}_"" + intIndex);", vastrCtrlName(0)))
                        objCheckScript.AppendLine(vstrTab & vbTab & "return false;")
                        objCheckScript.AppendLine(vstrTab & "}")
                End Select
            Case "HtmlSelect"
                Dim objControl As HtmlSelect = robjControl
                Select Case venumInputType
                    Case clsDefinition.enumInputType.MustType
                        ' A select counts as empty only when its value is "" and the first option
                        ' is selected.
                        objCheckScript.AppendLine(vstrTab & String.Format("if (vintMode == 0 && frmFormData.elements(""{0}_"" + intIndex).value == """" && frmFormData.elements(""{0}_"" + intIndex).selectedIndex == 0)", vastrCtrlName(0)))
                        objCheckScript.AppendLine(vstrTab & "{")
                        objCheckScript.AppendLine(vstrTab & vbTab & String.Format("strMeg = ""{0}は省略できません"";", vstrTitle.Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "")))
                        objCheckScript.AppendLine(vstrTab & vbTab & String.Format("ctlError = frmFormData.elements(""{0}_"" + intIndex);", vastrCtrlName(0)))
                        objCheckScript.AppendLine(vstrTab & vbTab & "return false;")
                        objCheckScript.AppendLine(vstrTab & "}")
                End Select
            Case "HtmlInputRadioButton"
                Dim objControl As HtmlInputRadioButton = robjControl
                Select Case venumInputType
                    Case clsDefinition.enumInputType.MustType
                        objCheckScript.Append(vstrTab & "if (vintMode == 0 ")
                        For Each strName As String In vastrCtrlName
                            ' The placeholder is replaced by a quote-break so the index is spliced
                            ' into the JavaScript string, e.g. "rdo{0}A" becomes
                            ' frmFormData.elements("rdo_" + intIndex + "A").
                            objCheckScript.Append(String.Format("&& frmFormData.elements(""{0}"").checked == false ", String.Format(strName, "_"" + intIndex + """)))
                        Next
                        objCheckScript.AppendLine(")")
                        objCheckScript.AppendLine(vstrTab & "{")
                        objCheckScript.AppendLine(vstrTab & vbTab & String.Format("strMeg = ""{0}は省略できません"";", vstrTitle.Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "")))
                        objCheckScript.AppendLine(vstrTab & vbTab & String.Format("ctlError = frmFormData.elements(""{0}"");", String.Format(vastrCtrlName(0), "_"" + intIndex + """)))
                        objCheckScript.AppendLine(vstrTab & vbTab & "return false;")
                        objCheckScript.AppendLine(vstrTab & "}")
                End Select
        End Select

        Return objCheckScript.ToString
    End Function

    ''' <summary>
    ''' キャリー詳細で新規行が追加されていたらtrueを返却
    ''' </summary>
    ''' <param name="robjControl"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function mCreateDetailmBlankCheckFunctionName(ByVal vstrTab As String, ByVal vastrCtrlName() As String, ByVal vblnIsReadOnly As Boolean, ByRef robjControl As HtmlControl, ByVal venumInputType As clsDefinition.enumInputType, ByVal vblnNullInsert As Boolean) As String

        ' Builds JavaScript that returns true when a detail row holds input, and uses the variable
        ' vintIndex rather than intIndex; vblnIsReadOnly is not consulted. Hidden inputs and
        ' radios emit nothing.
        Dim objCheckScript As New System.Text.StringBuilder

        ' Without null-insert, a field counts as entered only when it is non-empty and differs
        ' from the element's AdvDefaultValue property, so untouched defaults do not create a row.
        If vblnNullInsert = False Then

            Select Case robjControl.GetType.Name
                Case "HtmlInputText"
                    ' Both placeholders take the same name, e.g. "txtQty" compares
                    ' frmFormData.elements("txtQty_" + vintIndex).value with that element's
                    ' AdvDefaultValue.
                    objCheckScript.AppendLine(vstrTab & String.Format("if (frmFormData.elements(""{0}_"" + vintIndex).value != """" && frmFormData.elements(""{0}_"" + vintIndex).value != frmFormData.elements(""{1}_"" + vintIndex).{2} )", vastrCtrlName(0), vastrCtrlName(0), "AdvDefaultValue"))
                    objCheckScript.AppendLine(vstrTab & "{")
                    objCheckScript.AppendLine(vstrTab & vbTab & "return true;")
                    objCheckScript.AppendLine(vstrTab & "}")
                Case "HtmlInputHidden"

                Case "HtmlTextArea"
                    objCheckScript.AppendLine(vstrTab & String.Format("if (frmFormData.elements(""{0}_"" + vintIndex).value != """" && frmFormData.elements(""{0}_"" + vintIndex).value != frmFormData.elements(""{1}_"" + vintIndex).{2} )", vastrCtrlName(0), vastrCtrlName(0), "AdvDefaultValue"))
                    objCheckScript.AppendLine(vstrTab & "{")
                    objCheckScript.AppendLine(vstrTab & vbTab & "return true;")
                    objCheckScript.AppendLine(vstrTab & "}")
                Case "HtmlSelect"
                    Dim objControl As HtmlSelect = robjControl
                    ' Selects additionally require selectedIndex != 0, so keeping the first option
                    ' never counts as input.
                    objCheckScript.AppendLine(vstrTab & String.Format("if (frmFormData.elements(""{0}_"" + vintIndex).value != """" && frmFormData.elements(""{0}_"" + vintIndex).value != frmFormData.elements(""{1}_"" + vintIndex).{2} && frmFormData.elements(""{3}_"" + vintIndex).selectedIndex != 0 )", vastrCtrlName(0), vastrCtrlName(0), "AdvDefaultValue", vastrCtrlName(0)))
                    objCheckScript.AppendLine(vstrTab & "{")
                    objCheckScript.AppendLine(vstrTab & vbTab & "return true;")
                    objCheckScript.AppendLine(vstrTab & "}")
                Case "HtmlInputRadioButton"

            End Select

        Else

            ' With null-insert, any non-empty value counts as entered, whatever the default.
            Select Case robjControl.GetType.Name
                Case "HtmlInputText"
                    objCheckScript.AppendLine(vstrTab & String.Format("if (frmFormData.elements(""{0}_"" + vintIndex).value != """" )", vastrCtrlName(0)))
                    objCheckScript.AppendLine(vstrTab & "{")
                    objCheckScript.AppendLine(vstrTab & vbTab & "return true;")
                    objCheckScript.AppendLine(vstrTab & "}")
                Case "HtmlInputHidden"

                Case "HtmlTextArea"
                    objCheckScript.AppendLine(vstrTab & String.Format("if (frmFormData.elements(""{0}_"" + vintIndex).value != """" )", vastrCtrlName(0)))
                    objCheckScript.AppendLine(vstrTab & "{")
                    objCheckScript.AppendLine(vstrTab & vbTab & "return true;")
                    objCheckScript.AppendLine(vstrTab & "}")
                Case "HtmlSelect"
                    Dim objControl As HtmlSelect = robjControl
                    objCheckScript.AppendLine(vstrTab & String.Format("if (frmFormData.elements(""{0}_"" + vintIndex).value != """" )", vastrCtrlName(0)))
                    objCheckScript.AppendLine(vstrTab & "{")
                    objCheckScript.AppendLine(vstrTab & vbTab & "return true;")
                    objCheckScript.AppendLine(vstrTab & "}")
                Case "HtmlInputRadioButton"

            End Select
        End If

        ' Empty when the control type or mode produced no test.
        Return objCheckScript.ToString
    End Function

#End Region

#End Region

End Class
