' Formats drop-down lists. The list type is MasterType when a master setting object is assigned
' and ItemType otherwise. The default value is an empty fixed value, and text formatting is left
' to the base class.
Option Strict On


Imports System.Web.UI.HtmlControls
Imports FENDADEX.EV.AF.Form.Master
Imports FENDADEX.EV.AF.Mobile.Form.Constant.clsConstValue


<Serializable()> _
Public Class clsAdvFormatDropDownList
    Inherits clsAdvFormatBase

    Public Sub New()

        pobjDefaultValue = New clsAdvDefaultFixedValue("")

    End Sub

    ''' <summary>
    ''' Derived on every read from pobjMasterSetting, so assigning or clearing that property
    ''' switches the type.
    ''' </summary>
    Public ReadOnly Property penumDropDownListType() As clsDefinition.enumDropDownListType
        Get
            If pobjMasterSetting Is Nothing Then
                Return clsDefinition.enumDropDownListType.ItemType
            End If

            Return clsDefinition.enumDropDownListType.MasterType
        End Get
    End Property

    Public Property pobjMasterSetting() As clsAdvFrmMaster
        Get
            Return _pobjMasterSetting
        End Get
        Set(ByVal value As clsAdvFrmMaster)
            _pobjMasterSetting = value
        End Set
    End Property
    Private _pobjMasterSetting As clsAdvFrmMaster

    Public Overrides Function mFormatChange(ByVal vstrTarget As String) As String


        Return MyBase.mFormatChange(vstrTarget)

    End Function

End Class
