' Stand-in for the workflow server's libraries (FENDADEX.EV.AF basAdvCommon, basAdvResource, clsAdvFormFunction,
' clsAdvWorkflowData; FENDADEX.MobileConnector.Workflow clsAdvWsManager, basAdvMisc). A job's record and its
' stored form data are read from (and the page's saves written to) an XML file of jobs, whose path the
' wf_job_file preference gives:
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
        Private Const ADV_RECINDEX As String = "ADV_RECINDEX"

        ''' <summary>The job's stored form data as DataSet XML (an empty DataSet for a job without data).</summary>
        Public Function GetFormData(ByVal vstrLoginID As String, ByVal vstrPassword As String, ByVal vstrXml As String) As String
            Dim strMessage As String = ""
            Dim objJob As XElement = FENDADEX.EV.AF.mGetJob(CInt(XElement.Parse(vstrXml).Elements().First(Function(e) e.Name.LocalName = "JobNum").Value), strMessage)
            If objJob Is Nothing Then Throw New Exception(strMessage)
            Return If(objJob.Elements().FirstOrDefault()?.ToString(), "<NewDataSet />")
        End Function

        ''' <summary>
        ''' Stores the values of the page's apply XML (clsAdvFormDBAccess.mGetApplyDataXML) in the job's data,
        ''' adding a job not yet in the file: <SetFormData xmlns="AdvWs"><JobNum>1</JobNum><DBData>
        ''' <Common Table="T" .../><Data Col="C" Value="V" />...</DBData>...</SetFormData>. Each DBData is the
        ''' table's record with the same ADV_RECINDEX (a main table's only record); a detail table keeps only the
        ''' records sent.
        ''' </summary>
        Public Sub SetFormData(ByVal vstrLoginID As String, ByVal vstrPassword As String, ByVal vstrXml As String)
            Dim strFile As String = EVPreference.Current.GetPreference("wf_job_file")
            Dim objDoc As XDocument = XDocument.Load(strFile)
            Dim objParam As XElement = XElement.Parse(vstrXml)
            For Each objElement As XElement In objParam.DescendantsAndSelf()
                objElement.Name = objElement.Name.LocalName
            Next
            Dim strJobNo As String = objParam.Element("JobNum").Value
            Dim objJob As XElement = objDoc.Root.Elements("job").FirstOrDefault(Function(e) CStr(e.Attribute("no")) = strJobNo)
            If objJob Is Nothing Then
                objJob = New XElement("job", New XAttribute("no", strJobNo))
                objDoc.Root.Add(objJob)
            End If
            If Not objJob.HasElements Then objJob.Add(New XElement("NewDataSet"))
            Dim objDataSet As XElement = objJob.Elements().First()
            Dim lstSent As New List(Of XElement)
            For Each objDBData As XElement In objParam.Elements("DBData")
                Dim strTable As String = Xml.XmlConvert.EncodeLocalName(objDBData.Element("Common").Attribute("Table").Value)
                Dim strRecIndex As String = objDBData.Elements("Data").Where(Function(e) CStr(e.Attribute("Col")) = ADV_RECINDEX).Select(Function(e) CStr(e.Attribute("Value"))).FirstOrDefault()
                Dim objRow As XElement = objDataSet.Elements(strTable).FirstOrDefault(Function(e) CStr(e.Element(ADV_RECINDEX)) = strRecIndex)
                If objRow Is Nothing Then
                    objRow = New XElement(strTable)
                    objDataSet.Add(objRow)
                End If
                For Each objData As XElement In objDBData.Elements("Data")
                    objRow.SetElementValue(Xml.XmlConvert.EncodeLocalName(CStr(objData.Attribute("Col")).Trim("["c, "]"c)), CStr(objData.Attribute("Value")))
                Next
                lstSent.Add(objRow)
            Next
            ' 送られなかった明細行は削除
            objDataSet.Elements().Where(Function(e) e.Element(ADV_RECINDEX) IsNot Nothing AndAlso Not lstSent.Contains(e) AndAlso lstSent.Any(Function(s) s.Name = e.Name)).Remove()
            objDoc.Save(strFile)
        End Sub
    End Class

    Public Class clsAdvWsManager
        Public ReadOnly pobjWs As New clsAdvWs
        Public ReadOnly pstrWSLoginID As String = EVPreference.Current.GetPreference("wf_ws_login_id")
        Public ReadOnly pstrWSPassWord As String = EVPreference.Current.GetPreference("wf_ws_password")

        Public Sub New(ByVal vblnConnect As Boolean)
        End Sub
    End Class
End Namespace
