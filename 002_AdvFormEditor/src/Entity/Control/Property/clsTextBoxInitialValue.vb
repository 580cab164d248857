' Holds the three initial-value settings of a text box as enum-typed properties backed by Integer
' fields that each start at 1, so a new instance carries 1 for every setting until the
' three-argument constructor or a setter replaces it. The display text is worked out from the
' stored initial type on every read rather than kept.
Imports FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess
#Region " AdvFormEditor.Entity.Control.Property namespace "
Namespace Entity.Control.Property

    <Serializable()> _
    Public Class clsTextBoxInitialValue
        ''' <summary>
        ''' Stored as Integer and converted to and from enumApplyInitialType by the property, so the
        ''' default 1 is whichever enum member has that value.
        ''' </summary>
        Private _penumApplyInitialType As Integer = 1
        Public Property penumApplyInitialType() As enumApplyInitialType
            Get
                Return _penumApplyInitialType
            End Get
            Set(ByVal Value As enumApplyInitialType)
                _penumApplyInitialType = Value
            End Set
        End Property

        Private _penumApplyAgentType As Integer = 1
        Public Property penumApplyAgentType() As enumApplyAgentType
            Get
                Return _penumApplyAgentType
            End Get
            Set(ByVal Value As enumApplyAgentType)
                _penumApplyAgentType = Value
            End Set
        End Property

        Private _penumApplySectionChange As Integer = 1
        Public Property penumApplySectionChange() As enumApplySectionChange
            Get
                Return _penumApplySectionChange
            End Get
            Set(ByVal Value As enumApplySectionChange)
                _penumApplySectionChange = Value
            End Set
        End Property

        ''' <summary>
        ''' Left out of XML serialization because it is recomputed from _penumApplyInitialType on
        ''' each read via frmPE_TextBoxInitialValue.mGetApplyInitialDisplay.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore()> _
        Public ReadOnly Property pstrApplyInitialTypeDisplay() As String
            Get
                Return frmPE_TextBoxInitialValue.mGetApplyInitialDisplay(_penumApplyInitialType)
            End Get
        End Property

        ''' <summary>
        ''' Parameterless constructor keeps the defaults of 1; XmlSerializer needs it to create
        ''' instances.
        ''' </summary>
        Sub New()
        End Sub


        Sub New(ByVal venumInitialType As enumApplyInitialType, ByVal venumAgentType As enumApplyAgentType, ByVal venumSectionChange As enumApplySectionChange)
            penumApplyInitialType = venumInitialType
            penumApplyAgentType = venumAgentType
            penumApplySectionChange = venumSectionChange
        End Sub

    End Class

End Namespace
#End Region
