' Stand-in for the portal's user database (FENDADEX.EV.User.Common, FENDADEX.EV.AF.UserAccessFacade):
' users, divisions and groups are looked up by number in an XML file, whose path is the connection
' string, e.g. <directory><user no="U1" name="..."/><division no="D1" name="..."/><group no="G1" name="..."/></directory>.
Imports System.Xml.Linq

Namespace FENDADEX.EV.User.Common
    Public Enum EVConditionOperator
        Eq
    End Enum
    Public Enum EVUserQueryColumn
        User_No
    End Enum
    Public Enum EVDivisionQueryColumn
        Division_No
    End Enum
    Public Enum EVGroupQueryColumn
        Group_No
    End Enum

    Public Class EVQuery(Of TColumn)
        Public Property ConditionColumn As TColumn
        Public Property ConditionOperator As EVConditionOperator
        Public Property ConditionValue As String
    End Class
    Public Class EVUserQuery
        Inherits EVQuery(Of EVUserQueryColumn)
    End Class
    Public Class EVDivisionQuery
        Inherits EVQuery(Of EVDivisionQueryColumn)
    End Class
    Public Class EVGroupQuery
        Inherits EVQuery(Of EVGroupQueryColumn)
    End Class

    Public Interface IUser
    End Interface
    Public Interface IDivision
    End Interface
    Public Interface IGroup
    End Interface

    Public Class EVGroup
        Implements IGroup
        Public Property Name As String
    End Class
    Public Class EVDivision
        Inherits EVGroup
        Implements IDivision
        Public Property CustomAttribute1 As String
        Public Property CustomAttribute2 As String
        Public Property CustomAttribute3 As String
        Public Property CustomAttribute4 As String
        Public Property CustomAttribute5 As String
    End Class
    Public Class EVUser
        Inherits EVDivision
        Implements IUser
        Public Property LogonID As String
        Public Property SealName As String
        Public Property EMailAddress As String
        Public Property AppointmentName As String
        Public Property AppointmentLevel As Integer
    End Class
End Namespace

Namespace FENDADEX.EV.AF.UserAccessFacade
    Public Class AFUserAccessFacade
        Private ReadOnly _pstrFile As String

        Public Sub New(ByVal vstrConnection As String, ByVal vstrProviderName As String)
            _pstrFile = vstrConnection
        End Sub

        Private Function mFind(ByVal vstrTag As String, ByVal vstrNo As String) As IEnumerable(Of XElement)
            Return XDocument.Load(_pstrFile).Root.Elements(vstrTag).Where(Function(e) CStr(e.Attribute("no")) = vstrNo)
        End Function

        Private Shared Sub mFill(ByVal vobjTarget As EV.User.Common.EVDivision, ByVal vobjElement As XElement)
            vobjTarget.Name = CStr(vobjElement.Attribute("name"))
            vobjTarget.CustomAttribute1 = CStr(vobjElement.Attribute("custom1"))
            vobjTarget.CustomAttribute2 = CStr(vobjElement.Attribute("custom2"))
            vobjTarget.CustomAttribute3 = CStr(vobjElement.Attribute("custom3"))
            vobjTarget.CustomAttribute4 = CStr(vobjElement.Attribute("custom4"))
            vobjTarget.CustomAttribute5 = CStr(vobjElement.Attribute("custom5"))
        End Sub

        Public Function GetUsers(ByVal vobjQuery As EV.User.Common.EVUserQuery, ByVal vblnAll As Boolean) As List(Of EV.User.Common.IUser)
            Return mFind("user", vobjQuery.ConditionValue).Select(Function(e)
                                                                       Dim objUser As New EV.User.Common.EVUser
                                                                       mFill(objUser, e)
                                                                       objUser.LogonID = CStr(e.Attribute("logonID"))
                                                                       objUser.SealName = CStr(e.Attribute("sealName"))
                                                                       objUser.EMailAddress = CStr(e.Attribute("email"))
                                                                       objUser.AppointmentName = CStr(e.Attribute("appointmentName"))
                                                                       objUser.AppointmentLevel = If(CType(e.Attribute("appointmentLevel"), Integer?), 0)
                                                                       Return CType(objUser, EV.User.Common.IUser)
                                                                   End Function).ToList()
        End Function

        Public Function GetDivisions(ByVal vobjQuery As EV.User.Common.EVDivisionQuery, ByVal vblnAll As Boolean) As List(Of EV.User.Common.IDivision)
            Return mFind("division", vobjQuery.ConditionValue).Select(Function(e)
                                                                           Dim objDivision As New EV.User.Common.EVDivision
                                                                           mFill(objDivision, e)
                                                                           Return CType(objDivision, EV.User.Common.IDivision)
                                                                       End Function).ToList()
        End Function

        Public Function GetGroups(ByVal vobjQuery As EV.User.Common.EVGroupQuery, ByVal vblnAll As Boolean) As List(Of EV.User.Common.IGroup)
            Return mFind("group", vobjQuery.ConditionValue).Select(Function(e) CType(New EV.User.Common.EVGroup With {.Name = CStr(e.Attribute("name"))}, EV.User.Common.IGroup)).ToList()
        End Function
    End Class
End Namespace
