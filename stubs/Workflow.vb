' Stand-in for the workflow server's libraries (FENDADEX.EV.AF basAdvCommon, basAdvResource, clsAdvFormFunction,
' clsAdvWorkflowData; FENDADEX.MobileConnector.Workflow clsAdvWsManager, basAdvMisc). A job's record and its
' stored form data are read from an XML file of jobs, whose path the wf_job_file preference gives:
' <jobs><job no="1" formNo="F001" date="2026/12/01" applicant="U1" applicantName="..." section="D1"
'   sectionName="..." orgSection="" agent="" agentSection=""><NewDataSet>...</NewDataSet></job></jobs>
Imports System.Xml.Linq
Imports FENDADEX.EV.Config.Preferences

Namespace FENDADEX.EV.AF
    Public Module basAdvCommon
        Public Enum enumProviderType
            SQLOLEDB
            IBMDA400
            OraOLEDB
        End Enum

        ''' <summary>The job's element in the jobs file; Nothing (with the message set) when there is none.</summary>
        Friend Function mGetJob(ByVal vintJobNo As Integer, ByRef rstrMessage As String) As XElement
            Try
                Dim objJob As XElement = XDocument.Load(EVPreference.Current.GetPreference("wf_job_file")).Root.Elements("job").FirstOrDefault(Function(e) CInt(e.Attribute("no")) = vintJobNo)
                If objJob Is Nothing Then rstrMessage = String.Format("ジョブ{0}が見つかりません", vintJobNo)
                Return objJob
            Catch ex As Exception
                rstrMessage = ex.Message
                Return Nothing
            End Try
        End Function
    End Module

    Public Module basAdvResource
        Private ReadOnly _pdicResource As New Dictionary(Of String, String()) From {
            {"ADV_COM_BTN_SEARCH", {"検索", "Search"}},
            {"ADV_COM_BTN_REFERENCE", {"参照", "Browse"}},
            {"ADV_LIST_SEARCH_LIIKE", {"あいまい検索", "Partial match"}}}

        ''' <summary>The caption of a key: English for "en", Japanese otherwise.</summary>
        Public Function mGetResource(ByVal vstrLanguageCode As String, ByVal vstrKey As String) As String
            Return _pdicResource(vstrKey)(If(String.Equals(vstrLanguageCode, "en", StringComparison.OrdinalIgnoreCase), 1, 0))
        End Function
    End Module

    Public Class clsAdvWorkflowData
        Public pstrFormNo As String = ""

        Public Function mGetDataKey(ByVal vintJobNo As Integer, ByRef rstrMessage As String) As Boolean
            Dim objJob As XElement = mGetJob(vintJobNo, rstrMessage)
            If objJob Is Nothing Then Return False
            pstrFormNo = CStr(objJob.Attribute("formNo"))
            Return True
        End Function
    End Class

    Public Class clsAdvFormFunction
        Public pstrShinseiDate As String = ""
        Public pstrShinseisyaID As String = ""
        Public pstrShinseisyaName As String = ""
        Public pstrShinseisyaSecID As String = ""
        Public pstrShinseisyaSecName As String = ""
        Public pstrShinseisyaOrgSecID As String = ""
        Public pstrDairiShinseisyaID As String = ""
        Public pstrDairiShinseisyaSecID As String = ""

        Public Function mGetShinseiInfo(ByVal vintJobNo As Integer, ByRef rstrMessage As String) As Boolean
            Dim objJob As XElement = mGetJob(vintJobNo, rstrMessage)
            If objJob Is Nothing Then Return False
            pstrShinseiDate = If(CStr(objJob.Attribute("date")), "")
            pstrShinseisyaID = If(CStr(objJob.Attribute("applicant")), "")
            pstrShinseisyaName = If(CStr(objJob.Attribute("applicantName")), "")
            pstrShinseisyaSecID = If(CStr(objJob.Attribute("section")), "")
            pstrShinseisyaSecName = If(CStr(objJob.Attribute("sectionName")), "")
            pstrShinseisyaOrgSecID = If(CStr(objJob.Attribute("orgSection")), "")
            pstrDairiShinseisyaID = If(CStr(objJob.Attribute("agent")), "")
            pstrDairiShinseisyaSecID = If(CStr(objJob.Attribute("agentSection")), "")
            Return True
        End Function
    End Class
End Namespace

Namespace FENDADEX.MobileConnector.Workflow
    Public Module basAdvMisc
        Public Function mGetXmlEncodeString(ByVal vstrData As String) As String
            Return If(vstrData, "").Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace("""", "&quot;").Replace("'", "&apos;")
        End Function
    End Module

    ''' <summary>The workflow web service: answers from the jobs file.</summary>
    Public Class clsAdvWs
        ''' <summary>The job's stored form data as DataSet XML (an empty DataSet for a job without data).</summary>
        Public Function GetFormData(ByVal vstrLoginID As String, ByVal vstrPassword As String, ByVal vstrXml As String) As String
            Dim strMessage As String = ""
            Dim objJob As XElement = FENDADEX.EV.AF.mGetJob(CInt(XElement.Parse(vstrXml).Elements().First(Function(e) e.Name.LocalName = "JobNum").Value), strMessage)
            If objJob Is Nothing Then Throw New Exception(strMessage)
            Return If(objJob.Elements().FirstOrDefault()?.ToString(), "<NewDataSet />")
        End Function
    End Class

    Public Class clsAdvWsManager
        Public ReadOnly pobjWs As New clsAdvWs
        Public ReadOnly pstrWSLoginID As String = EVPreference.Current.GetPreference("wf_ws_login_id")
        Public ReadOnly pstrWSPassWord As String = EVPreference.Current.GetPreference("wf_ws_password")

        Public Sub New(ByVal vblnConnect As Boolean)
        End Sub
    End Class
End Namespace
