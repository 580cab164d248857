' Holds the IDs and display resources for a refer button and a clear button on a master-lookup
' field. Both client check overrides return an empty string whether or not the field is read-only,
' so this format adds no client-side validation.
Option Strict On

Imports System.Web.UI.HtmlControls
Imports System.Text
Imports FENDADEX.EV.AF.Mobile.Form.Constant.clsConstValue


<Serializable()> _
Public Class clsAdvFormatMaster
    Inherits clsAdvFormatBase

    ''' <summary>
    ''' Leaves the button settings as Nothing and the default value as the base class leaves it.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Stores both buttons' IDs and display resources, and defaults the value to an empty fixed
    ''' value.
    ''' </summary>
    Public Sub New(ByVal vstrReferButtonID As String,
                    ByVal vobjReferButtonDisplay As clsAdvTitleResource,
                    ByVal vstrClearButtonID As String,
                    ByVal vobjClearButtonDisplay As clsAdvTitleResource)

        pstrReferButtonID = vstrReferButtonID
        pobjReferButtonDisplay = vobjReferButtonDisplay

        pstrClearButtonID = vstrClearButtonID
        pobjClearButtonDisplay = vobjClearButtonDisplay

        pobjDefaultValue = New clsAdvDefaultFixedValue("")
    End Sub

    Public Property pstrReferButtonID() As String
        Get
            Return _pstrReferButtonID
        End Get
        Set(ByVal value As String)
            _pstrReferButtonID = value
        End Set
    End Property
    Private _pstrReferButtonID As String

    Public Property pobjReferButtonDisplay() As clsAdvTitleResource
        Get
            Return _pobjReferButtonDisplay
        End Get
        Set(ByVal value As clsAdvTitleResource)
            _pobjReferButtonDisplay = value
        End Set
    End Property
    Private _pobjReferButtonDisplay As clsAdvTitleResource

    Public Property pstrClearButtonID() As String
        Get
            Return _pstrClearButtonID
        End Get
        Set(ByVal value As String)
            _pstrClearButtonID = value
        End Set
    End Property
    Private _pstrClearButtonID As String

    Public Property pobjClearButtonDisplay() As clsAdvTitleResource
        Get
            Return _pobjClearButtonDisplay
        End Get
        Set(ByVal value As clsAdvTitleResource)
            _pobjClearButtonDisplay = value
        End Set
    End Property
    Private _pobjClearButtonDisplay As clsAdvTitleResource


    ''' <summary>
    ''' The read-only exit and the empty builder both yield an empty string, so the result is the
    ''' same in every case.
    ''' </summary>
    Public Overrides Function mCreateClientCheckScriptMain(ByVal vstrTab As String, ByVal vastrCtrlName() As String, ByVal vstrTitle As String, ByVal vblnIsReadOnly As Boolean, ByRef robjControl As HtmlControl, ByVal venumInputType As clsDefinition.enumInputType) As String

        If vblnIsReadOnly = True Then
            '読取専用なら、終わり
            Return ""
        End If

        Dim sb As New StringBuilder

        Return sb.ToString

    End Function

    ''' <summary>
    ''' Also yields an empty string in every case, for detail rows as for the main form.
    ''' </summary>
    Public Overrides Function mCreateClientCheckScriptDetail(ByVal vstrTab As String, ByVal vastrCtrlName() As String, ByVal vstrTitle As String, ByVal vblnIsReadOnly As Boolean, ByRef robjControl As HtmlControl, ByVal venumInputType As clsDefinition.enumInputType) As String

        If vblnIsReadOnly = True Then
            '読取専用なら、終わり
            Return ""
        End If

        Dim sb As New StringBuilder

        Return sb.ToString

    End Function

End Class
