Imports FENDADEX.EV.AF.Form.Master
Imports FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess

#Region " 申請情報引き継ぎクラス"
''' <summary>
''' Keeps three workflow enum settings and uses them to fill the inherited pstrDefaultValue with a
''' default applicant value. The settings come from the three-argument constructor or, after XML
''' deserialization through the parameterless constructor, from the property setters. They must be
''' in place before mInitDefaultValue runs, because that method reads them and passes them with the
''' job number to GetApplyUserInfoByEnum.
''' </summary>
<Serializable()> _
Public Class clsAdvDefaultApplicantValue
    Inherits clsAdvDefaultBase

    ''' <summary>
    ''' XML serialization needs a parameterless constructor, because the base class lists this type
    ''' in XmlInclude.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Sets all three settings at once, so an instance built this way is ready for
    ''' mInitDefaultValue straight away.
    ''' </summary>
    Public Sub New( _
    ByVal venumApplyInitialType As enumApplyInitialType, _
    ByVal venumApplyAgentType As enumApplyAgentType, _
    ByVal venumApplySectionChange As clsWFSystemDataAccess.enumApplySectionChange _
    )

        Me._penumApplyInitialType = venumApplyInitialType
        Me._penumApplyAgentType = venumApplyAgentType
        Me._penumApplySectionChange = venumApplySectionChange

    End Sub

#Region "メンバー"

    ''' <summary>
    ''' After the parameterless constructor, each backing field keeps its enum's zero value until a
    ''' setter or deserialization assigns it.
    ''' </summary>
    Private _penumApplyInitialType As clsWFSystemDataAccess.enumApplyInitialType
    Public Property penumApplyInitialType() As clsWFSystemDataAccess.enumApplyInitialType
        Get
            Return _penumApplyInitialType
        End Get
        Set(value As clsWFSystemDataAccess.enumApplyInitialType)
            _penumApplyInitialType = value
        End Set
    End Property

    Private _penumApplyAgentType As clsWFSystemDataAccess.enumApplyAgentType
    Public Property penumApplyAgentType() As clsWFSystemDataAccess.enumApplyAgentType
        Get
            Return _penumApplyAgentType
        End Get
        Set(value As clsWFSystemDataAccess.enumApplyAgentType)
            _penumApplyAgentType = value
        End Set
    End Property

    Private _penumApplySectionChange As clsWFSystemDataAccess.enumApplySectionChange
    Public Property penumApplySectionChange() As clsWFSystemDataAccess.enumApplySectionChange
        Get
            Return _penumApplySectionChange
        End Get
        Set(value As clsWFSystemDataAccess.enumApplySectionChange)
            _penumApplySectionChange = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' vintJobNumber and the three stored enum settings decide which applicant detail becomes the
    ''' default.
    ''' </summary>
    Public Overrides Sub mInitDefaultValue(vintJobNumber As Integer)
        ' lintDay is handed over without a value.
        Dim lintDay As System.Nullable(Of Integer)
        ' The settings are read at call time, and the result replaces any earlier pstrDefaultValue
        ' on each call.
        Me.pstrDefaultValue = GetApplyUserInfoByEnum(Me.penumApplyInitialType, vintJobNumber, lintDay, _
                                                     Me.penumApplyAgentType, Me.penumApplySectionChange)
    End Sub

End Class
#End Region
