' Holds the settings for one master-data lookup: title, internal ID, database login details, table
' with key, display and sort columns, column type, detail flag, table or view kind, schema and
' authentication mode. It is serialized to XML under the root element "clsAdvMasterData", and a
' property-display converter shows it with the Japanese labels given on each property. The master
' type code picks both the database kind reported by penumDBSoftware and the provider that the
' pstrConnectString getter uses. That getter builds the string from the stored server, catalog,
' user and password fields each time it is read. mClone copies all these settings into another
' instance, creating one when handed Nothing.
Option Explicit On
Option Strict On
Imports System.Xml.Serialization
Imports FENDADEX.EV.AF.Form.Master


<Serializable(), XmlRootAttribute("clsAdvMasterData"), System.ComponentModel.TypeConverterAttribute(GetType(Logic.FormControl.PropertyDisplayConverter))> _
Public Class clsAdvMasterData
	Private mstrTitle As String = ""                           '項目名
	Private mstrCtrlKeyID As String = ""                       '内部ID
	''' <summary>
	''' Defaults to 1, which both penumDBSoftware and the connection-string getter treat as SQL
	''' Server; 2 is Oracle and 4 is DB2.
	''' </summary>
	Private mshtMasterType As Short = 1															'マスタタイプ
	Private mstrDBName As String = ""                  'データベース名
	''' <summary>
	''' Becomes Initial Catalog for SQL Server and Data Source for DB2, while mstrDBName supplies
	''' the server, Oracle data source or DB2 location.
	''' </summary>
	Private mstrDataBaseName As String = ""														'データベース名(Oracle以外)
	Private mstrUserName As String = ""                                                         'データベースログインユーザ名
	Private mstrPassword As String = ""                                                         'データベースログインパスワード
	Private mstrTableName As String = ""                  'テーブル名
	Private mstrKeyColumn As String = ""                     'キー項目
	Private mstrDspColumn As String = ""                     '表示項目
	Private mstrSortColumn As String = ""                  'ソート項目
	Private mshtColmnType As Short = 0                  '条件(3:文字、1:数値)
	''' <summary>
	''' Holds the last built connection string; the getter overwrites it from the other fields
	''' before returning it.
	''' </summary>
	Private mstrConnectString As String = ""
	Private mblnDetail As Boolean = False
	Private menumTableViewType As FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumTableViewType = FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumTableViewType.Table
       Private mstrSchemaName As String = ""
       ''' <summary>
       ''' Defaults to SQL login, so a new instance builds a uid/pwd string for type 1 until this is
       ''' changed.
       ''' </summary>
       Private menumRefAuthType As FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumRefDBAuthType = FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumRefDBAuthType.AuthSQL

#Region "プロパティ"
	''' <summary>
	''' Marked XmlIgnore because it is derived from mshtMasterType on every read; only codes 1, 4
	''' and 2 have a case here.
	''' </summary>
	<Xml.Serialization.XmlIgnore()> Public ReadOnly Property penumDBSoftware() As clsAdvFrmMaster.enumDBType
		Get
			Select Case mshtMasterType
				Case 1
					Return clsAdvFrmMaster.enumDBType.SQLServer
				Case 4
					Return clsAdvFrmMaster.enumDBType.DB2
				Case 2
					Return clsAdvFrmMaster.enumDBType.Oracle

			End Select
		End Get
	End Property


       <Logic.FormControl.PropertyDisplayName("項目名")> <Xml.Serialization.XmlElement("pstrTitle")> Public Property pstrTitle() As String
		Get
			Return mstrTitle
		End Get
		Set(ByVal Value As String)
			' The text setters store a trimmed value, and Value.Trim throws NullReferenceException
			' when Value is Nothing.
			mstrTitle = Value.Trim
		End Set
	End Property
	<Logic.FormControl.PropertyDisplayName("内部ID")> <Xml.Serialization.XmlElement("pstrCtrlKeyID")> Public Property pstrCtrlKeyID() As String
		Get
			Return mstrCtrlKeyID
		End Get
		Set(ByVal Value As String)
			' The ID is stored exactly as given, without trimming.
			mstrCtrlKeyID = Value
		End Set
	End Property
	<Logic.FormControl.PropertyDisplayName("マスタタイプ")> <Xml.Serialization.XmlElement("pshtMasterType")> Public Property pshtMasterType() As Short
		Get
			Return mshtMasterType
		End Get
		Set(ByVal Value As Short)
			mshtMasterType = Value
		End Set
	End Property
	<Logic.FormControl.PropertyDisplayName("データベース名")> <Xml.Serialization.XmlElement("pstrDBName")> Public Property pstrDBName() As String
		Get
			Return mstrDBName
		End Get
		Set(ByVal Value As String)
			mstrDBName = Value.Trim
		End Set
	End Property
	<Logic.FormControl.PropertyDisplayName("ユーザー名")> <Xml.Serialization.XmlElement("pstrUserName")> Public Property pstrUserName() As String
		Get
			Return mstrUserName
		End Get
		Set(ByVal Value As String)
			mstrUserName = Value.Trim
		End Set
	End Property
	<Logic.FormControl.PropertyDisplayName("パスワード")> <Xml.Serialization.XmlElement("pstrPassword")> Public Property pstrPassword() As String
		Get
			Return mstrPassword
		End Get
		Set(ByVal Value As String)
			mstrPassword = Value.Trim
		End Set
	End Property
	<Logic.FormControl.PropertyDisplayName("アクセスデータベース")> <Xml.Serialization.XmlElement("pstrDataBaseName")> Public Property pstrDataBaseName() As String
		Get
			Return mstrDataBaseName
		End Get
		Set(ByVal Value As String)
			mstrDataBaseName = Value.Trim
		End Set
	End Property
	<Logic.FormControl.PropertyDisplayName("テーブル名")> <Xml.Serialization.XmlElement("pstrTableName")> Public Property pstrTableName() As String
		Get
			Return mstrTableName
		End Get
		Set(ByVal Value As String)
			mstrTableName = Value.Trim
		End Set
	End Property
	<Logic.FormControl.PropertyDisplayName("キー項目")> <Xml.Serialization.XmlElement("pstrKeyColumn")> Public Property pstrKeyColumn() As String
		Get
			Return mstrKeyColumn
		End Get
		Set(ByVal Value As String)
			mstrKeyColumn = Value.Trim
		End Set
	End Property
	<Logic.FormControl.PropertyDisplayName("表示項目")> <Xml.Serialization.XmlElement("pstrDspColumn")> Public Property pstrDspColumn() As String
		Get
			Return mstrDspColumn
		End Get
		Set(ByVal Value As String)
			mstrDspColumn = Value.Trim
		End Set
	End Property
	<Logic.FormControl.PropertyDisplayName("ソート項目")> <Xml.Serialization.XmlElement("pstrSortColumn")> Public Property pstrSortColumn() As String
		Get
			Return mstrSortColumn
		End Get
		Set(ByVal Value As String)
			mstrSortColumn = Value.Trim
		End Set
	End Property
	<Logic.FormControl.PropertyDisplayName("カラム型")> <Xml.Serialization.XmlElement("pshtColmnType")> Public Property pshtColmnType() As Short
		Get
			Return mshtColmnType
		End Get
		Set(ByVal Value As Short)
			mshtColmnType = Value
		End Set
	End Property
       <Logic.FormControl.PropertyDisplayName("認証種別")> <Xml.Serialization.XmlElement("penumRefAuthType")> _
         Public Property penumRefAuthType() As clsAdvFrmMaster.enumRefDBAuthType
           Get
               Return menumRefAuthType
           End Get
           Set(ByVal Value As clsAdvFrmMaster.enumRefDBAuthType)
               menumRefAuthType = Value
           End Set
       End Property


       <Logic.FormControl.PropertyDisplayName("接続文字")> _
          <Xml.Serialization.XmlElement("pstrConnectString")> Public Property pstrConnectString() As String
		Get
               ' Example for type 1 with SQL login, server "srv", user "u", password "p", catalog
               ' "db": the result is "Provider=SQLOLEDB;server=srv;uid=u;pwd=p;Initial
               ' Catalog=db;".
               Select Case mshtMasterType
                   Case 1  'SQL Server

                       ' Any auth type other than AuthSQL takes the integrated-security branch,
                       ' which puts no user name or password in the string.
                       If menumRefAuthType = clsAdvFrmMaster.enumRefDBAuthType.AuthSQL Then

                           mstrConnectString = "Provider=SQLOLEDB;server=" & mstrDBName.Trim & ";uid=" & _
                                               mstrUserName.Trim & ";pwd=" & mstrPassword.Trim & ";"
                           ' The catalog part is appended only when the trimmed catalog name is
                           ' non-empty, so an empty name yields a string with only the server and
                           ' the credentials.
                           If Not String.IsNullOrEmpty(mstrDataBaseName.Trim) Then
                               mstrConnectString &= "Initial Catalog=" & mstrDataBaseName.Trim & ";"
                           End If
                       Else
                           'SQLサーバー統合認証
                           mstrConnectString = "Provider=SQLOLEDB;server=" & mstrDBName.Trim & ";Integrated Security=SSPI;"
                           If Not String.IsNullOrEmpty(mstrDataBaseName.Trim()) Then
                               mstrConnectString &= "Initial Catalog=" & mstrDataBaseName.Trim & ";"
                           End If

                       End If


                   Case 2  'Oracle
                       ' The Oracle string uses mstrDBName as the data source and never includes
                       ' mstrDataBaseName.
                       mstrConnectString = "Provider=OraOLEDB.ORACLE;DATA Source=" & mstrDBName & ";User ID=" & _
                                   mstrUserName.Trim & " ;Password=" & mstrPassword.Trim & ";"

                   Case 4  'DB2
                       ' Example with catalog "SAMPLE", location "host", user "u", password "p":
                       ' "Provider=IBMDADB2;Data Source=SAMPLE;Location=host;UID=u;PWD=p".
                       mstrConnectString = "Provider=IBMDADB2;Data Source=" & mstrDataBaseName.Trim & ";Location=" & _
                                               mstrDBName.Trim & ";UID=" & mstrUserName.Trim & ";PWD=" & _
                                               mstrPassword.Trim & ""

                   Case Else
                       ' Every other master type code, including 0 and 3, reaches this Jet
                       ' provider branch with mstrDBName as the Data Source and a fixed Admin
                       ' user.
                       mstrConnectString = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & mstrDBName & ""

               End Select


               Return mstrConnectString
           End Get
		Set(ByVal Value As String)

			' Stores the trimmed value in the same field that the getter rebuilds.
			mstrConnectString = Value.Trim

           End Set
       End Property


       <Logic.FormControl.PropertyDisplayName("明細フラグ")> _
          <Xml.Serialization.XmlElement("pblnDetail")> Public Property pblnDetail() As Boolean
		Get
			' Stored only as a flag; no other member of this class reads it.
			Return mblnDetail
		End Get
		Set(ByVal Value As Boolean)
			mblnDetail = Value
		End Set
	End Property


       <Logic.FormControl.PropertyDisplayName("テーブル種別")> _
         <Xml.Serialization.XmlElement("penumTableViewType")> Public Property penumTableViewType() As clsAdvFrmMaster.enumTableViewType
           Get
               Return menumTableViewType
           End Get
           Set(ByVal Value As clsAdvFrmMaster.enumTableViewType)
               menumTableViewType = Value
           End Set
       End Property


       <Logic.FormControl.PropertyDisplayName("スキーマ名")> _
         <Xml.Serialization.XmlElement("pstrSchemaName")> Public Property pstrSchemaName() As String
           Get
               Return mstrSchemaName
           End Get
           Set(ByVal Value As String)
               ' Unlike the other text properties, the schema name is stored without trimming.
               mstrSchemaName = Value
           End Set
       End Property
#End Region

       ''' <summary>
       ''' ByRef lets a Nothing argument be replaced by a new instance that the caller then
       ''' receives. Otherwise the caller's existing object is filled in place, keeping its own
       ''' internal ID.
       ''' </summary>
       Public Sub mClone(ByRef objMaster As AdvFormEditor.clsAdvMasterData)

           If IsNothing(objMaster) = True Then objMaster = New AdvFormEditor.clsAdvMasterData

           ' Values are copied through the target's setters, so the text fields pass through Trim
           ' again on the way in.
           objMaster.pstrTitle = mstrTitle
           objMaster.pshtMasterType = mshtMasterType
           objMaster.pstrDBName = mstrDBName
           objMaster.pstrUserName = mstrUserName
           objMaster.pstrPassword = mstrPassword
           objMaster.pstrDataBaseName = mstrDataBaseName
           objMaster.pstrTableName = mstrTableName
           objMaster.pstrKeyColumn = mstrKeyColumn
           objMaster.pstrDspColumn = mstrDspColumn
           objMaster.pstrSortColumn = mstrSortColumn
           objMaster.pshtColmnType = mshtColmnType
           ' Reads this instance's property rather than the field, so the target receives a string
           ' freshly built from the fields copied above.
           objMaster.pstrConnectString = pstrConnectString
           objMaster.pblnDetail = mblnDetail
           objMaster.penumTableViewType = menumTableViewType
           ' After the copy, reading the target's pstrConnectString builds the same string from
           ' these copied fields.
           objMaster.penumRefAuthType = menumRefAuthType
           objMaster.pstrSchemaName = mstrSchemaName
       End Sub
End Class
