Option Strict Off
Option Explicit On

''' <summary>
''' フォーム定義（FORM_MST、ルート、使用範囲、公開範囲）の編集値を保持するクラス。
''' clsAdvEditorFormDataEdit.mUpdateData がこの値をデータベースへ書き込む。
''' 区切りのあるリスト（ルート、使用範囲のユーザー・部署・グループ）は「'」区切り、
''' カスタム値と公開範囲のID配列は添字1から使用する。
''' </summary>
Public Class clsAdvFormDataEdit

    'フォームマスタ
    Public mstrFormID As String = ""
    ''' <summary>
    ''' String fields start empty rather than Nothing, so they can be concatenated without a null
    ''' check. Short flags start at 0.
    ''' </summary>
    Public mstrFormName As String = ""
    Public mshtFormType As Short
    Public mstrASPFolder As String = ""
    Public mstrApprovalASP As String = ""
    Public mstrEntryASP As String = ""
    Public mshtPriorityFlg As Short
    Public mshtFixDateFlg As Short
    Public mshtFixDate1 As Short
    Public mshtFixDate2 As Short
    Public mshtContApply As Short
    Public mstrUsrValInfo As String = ""
    Public mstrValidStart As String = ""
    Public mstrValidEnd As String = ""
    Public mstrNote As String = ""
    Public mshtTitleID As Short
    Public mshtDataBaseType As Short
    Public mstrProvider As String = ""
    Public mstrDSN As String = ""
    Public mstrDBUserName As String = ""
    Public mstrDBPassword As String = ""
    Public mstrDBTableName As String = ""
    Public mshtAttachFlg As Short
    Public mstrOrder As String = ""
    Public mshtAgentAppFlg As Short
    Public mshtUsableFlg As Short
    Public mshtChangeSecFlg As Short
    Public mshtRenewApplyFlg As Short
    Public mshtTempSaveFlg As Short

    'ルート
    Public mstrRouteID As String = ""

    '使用範囲
    Public mstrLimitUserID As String = ""
    Public mstrLimitSecID As String = ""
    Public mshtSecLeaderFlg As Short
    Public mshtSecIncLowerFlg As Short
    Public mshtLimitClassNo As Short
    Public mshtClassLeadrtFlg As Short
    Public mshtLimitClassAttr As Short
    Public mstrLimitGrpID As String = ""
    Public mshtGrpLeaderFlg As Short
    Public mshtLimitLevelNo As Short
    Public mshtLimitLevelFlg As Short
    ''' <summary>
    ''' These arrays hold six slots, indices 0 to 5. Since use starts at index 1, five slots carry
    ''' values and index 0 stays empty.
    ''' </summary>
    Public mastrUserCustom() As String = {"", "", "", "", "", ""}
    Public mastrSectionCustom() As String = {"", "", "", "", "", ""}

    '公開範囲
    Public mshtOpenFlg As Short
    Public mshtOpenLv As Short
    Public mshtOpenDetailFlg As Short
    Public mshtOpenLimitFlg As Short
    Public mstrOpenFrom As String = ""
    Public mstrOpenTo As String = ""
    ''' <summary>
    ''' Each instance gets its own Collection, and VB Collection indices start at 1.
    ''' </summary>
    Public mobjOpenSearchCol As New Collection
    Public mobjOpenDispCol As New Collection
    Public mshtOpenAllUserUsableFlg As Short
    ''' <summary>
    ''' This stays Nothing until assigned, and OpenUserCount treats Nothing as zero entries.
    ''' </summary>
    Public mastrOpenUserID() As String
    Public mshtOpenSameSecFlg As Short
    Public mshtOpenSameSecLeaderFlg As Short
    Public mshtOpenUpperSecFlg As Short
    Public mshtOpenUpperSecLeaderFlg As Short
    Public mastrOpenSecID() As String
    Public mshtOpenSecLeaderFlg As Short
    Public mshtOpenSecIncLowerFlg As Short
    Public mshtOpenSecClassNo As Short
    Public mshtOpenSecClassLeaderFlg As Short
    Public mshtOpenSecClassAttr As Short
    Public mastrOpenGrpID() As String
    Public mshtOpenGrpLeaderFlg As Short
    Public mshtOpenPostNo As Short
    Public mshtOpenPostIncUpperFlg As Short
    ''' <summary>
    ''' This uses the same six-slot layout as the 使用範囲 custom arrays.
    ''' </summary>
    Public mastrOpenUserCustom() As String = {"", "", "", "", "", ""}
    Public mastrOpenSecCustom() As String = {"", "", "", "", "", ""}

    ''' <summary>公開範囲のユーザー数（mastrOpenUserID の添字1からの件数）</summary>
    Public ReadOnly Property OpenUserCount() As Integer
        Get
            ' A missing array counts as 0 instead of raising an error.
            If mastrOpenUserID Is Nothing Then Return 0
            ' UBound equals the count because index 0 is unused. An array dimensioned (3) holds
            ' entries 1 to 3 and gives 3. A zero-length array gives -1.
            Return UBound(mastrOpenUserID)
        End Get
    End Property

    ''' <summary>公開範囲の部署数（mastrOpenSecID の添字1からの件数）</summary>
    Public ReadOnly Property OpenSecCount() As Integer
        Get
            If mastrOpenSecID Is Nothing Then Return 0
            ' This follows the same rule as OpenUserCount, applied to mastrOpenSecID.
            Return UBound(mastrOpenSecID)
        End Get
    End Property

    ''' <summary>公開範囲のグループ数（mastrOpenGrpID の添字1からの件数）</summary>
    Public ReadOnly Property OpenGrpCount() As Integer
        Get
            If mastrOpenGrpID Is Nothing Then Return 0
            ' This follows the same rule as OpenUserCount, applied to mastrOpenGrpID.
            Return UBound(mastrOpenGrpID)
        End Get
    End Property

End Class
