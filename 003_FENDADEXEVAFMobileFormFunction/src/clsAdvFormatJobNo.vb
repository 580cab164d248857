Option Strict On


''' <summary>
''' Job number format. The parameterless constructor leaves both reset flags True. Both constructors
''' set an empty fixed default.
''' </summary>
Public Class clsAdvFormatJobNo
    Inherits clsAdvFormatBase

    Public Property pblnResetReApply() As Boolean
        Get
            Return _pblnResetReApply
        End Get
        Set(ByVal value As Boolean)
            _pblnResetReApply = value
        End Set
    End Property
    ''' <summary>
    ''' The True initializer runs before each constructor body, so the two-argument constructor then
    ''' overwrites it with whatever the caller passes, while the parameterless one keeps it.
    ''' </summary>
    Private _pblnResetReApply As Boolean = True

    Public Property pblnResetNewUseApply() As Boolean
        Get
            Return _pblnResetNewUseApply
        End Get
        Set(ByVal value As Boolean)
            _pblnResetNewUseApply = value
        End Set
    End Property
    Private _pblnResetNewUseApply As Boolean = True

    Public Sub New()
        MyBase.New()
        ' This assignment comes after MyBase.New(), so it replaces any default value the base
        ' constructor left in place.
        pobjDefaultValue = New clsAdvDefaultFixedValue("")
    End Sub

    ''' <summary>
    ''' Passing False for either argument is the only way, at construction, to turn that reset flag
    ''' off.
    ''' </summary>
    Public Sub New( _
            ByVal vblnResetReApply As Boolean, _
            ByVal vblnResetNewUseApply As Boolean)
        MyBase.New()
        pobjDefaultValue = New clsAdvDefaultFixedValue("")


        '再申請時リセット設定
        Me.pblnResetReApply = vblnResetReApply

        '再利用申請時リセット設定
        Me.pblnResetNewUseApply = vblnResetNewUseApply


    End Sub


End Class
