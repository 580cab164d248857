-- The editor's database: the tables and columns that the editor's SQL reads and writes.
-- Loaded by stubs/SqlServer (SQLite) into a new database; plain DDL that SQL Server takes as well.

-- レイアウト登録 (Regain 0: 実行用、1: 履歴用、2: コピー)
CREATE TABLE EDITOR_LAYOUT_REGIST (
    EDITOR_REGIST_FormNum nvarchar(20) NOT NULL,
    EDITOR_REGIST_Regain int NOT NULL,
    EDITOR_REGIST_LayoutFile ntext NULL,
    CONSTRAINT EDITOR_LAYOUT_REGIST_INDEX PRIMARY KEY (EDITOR_REGIST_FormNum, EDITOR_REGIST_Regain)
);

-- 登録履歴
CREATE TABLE EDITOR_HISTORY_DATA (
    EDITOR_HISTORY_FormNo nvarchar(20) NOT NULL,
    EDITOR_HISTORY_Table nvarchar(255) NULL,
    EDITOR_HISTORY_FileName nvarchar(255) NULL,
    EDITOR_HISTORY_RegDate datetime NULL,
    CONSTRAINT EDITOR_HISTORY_DATA_INDEX PRIMARY KEY (EDITOR_HISTORY_FormNo)
);

-- フォームマスタ
CREATE TABLE FORM_MST (
    FORM_FormNum nvarchar(20) NOT NULL,
    FORM_FormName nvarchar(100) NULL,
    FORM_FormType int NULL,
    FORM_ASPFolder nvarchar(255) NULL,
    FORM_ApprovalASP nvarchar(255) NULL,
    FORM_EntryASP nvarchar(255) NULL,
    FORM_PriorityFlg int NULL,
    FORM_FixedDateFlg int NULL,
    FORM_FixedDate1 int NULL,
    FORM_FixedDate2 int NULL,
    FORM_ContApply int NULL,
    FORM_UsrValInfo nvarchar(255) NULL,
    FORM_ValidStart nvarchar(20) NULL,
    FORM_ValidEnd nvarchar(20) NULL,
    FORM_Notes nvarchar(1000) NULL,
    FORM_TitleNo int NULL,
    FORM_DBType int NULL,
    FORM_DBProvider nvarchar(100) NULL,
    FORM_DBServer nvarchar(255) NULL,
    FORM_DBUserName nvarchar(100) NULL,
    FORM_DBPassWord nvarchar(255) NULL,
    FORM_TableName nvarchar(1000) NULL,
    FORM_AttachFlg int NULL,
    FORM_Order nvarchar(20) NULL,
    FORM_AgentAppFlg int NULL,
    FORM_UseableFlg int NULL,
    FORM_ChangeSecFlg int NULL,
    FORM_RenewApplyFlg int NULL,
    FORM_SaveFlg int NULL,
    CONSTRAINT FORM_MST_INDEX PRIMARY KEY (FORM_FormNum)
);

-- フォームのルート
CREATE TABLE FORM_ROUTE (
    FORMR_FormNum nvarchar(20) NOT NULL,
    FORMR_RouteNum nvarchar(20) NOT NULL,
    FORMR_Order int NULL
);

-- 使用範囲
CREATE TABLE FORM_USER (
    FORMU_FormNum nvarchar(20) NOT NULL,
    FORMU_Attr nvarchar(10) NULL,
    FORMU_ObjNum nvarchar(50) NULL,
    FORMU_PostNum int NULL,
    FORMU_LeaderFlg int NULL,
    FORMU_AttrFlg int NULL
);

-- 公開範囲
CREATE TABLE FORMO_MST (
    FORMO_FormNum nvarchar(20) NOT NULL,
    FORMO_OpenFlg int NULL,
    FORMO_OpenLv int NULL,
    FORMO_OpenDetailFlg int NULL,
    FORMO_OpenLimitFlg int NULL,
    FORMO_OpenFrom nvarchar(20) NULL,
    FORMO_OpenTo nvarchar(20) NULL
);

CREATE TABLE FORMO_SEARCH (
    FORMOS_FormNum nvarchar(20) NOT NULL,
    FORMOS_Order int NULL,
    FORMOS_TableName nvarchar(255) NULL,
    FORMOS_ColumnName nvarchar(255) NULL,
    FORMOS_DispName nvarchar(255) NULL,
    FORMOS_InputType int NULL,
    FORMOS_LikeSearch int NULL,
    FORMOS_ExpSearch int NULL,
    FORMOS_ScopeSearch int NULL,
    FORMOS_InputFormat nvarchar(100) NULL,
    FORMOS_Notes nvarchar(1000) NULL,
    FORMOS_RefDBType int NULL,
    FORMOS_RefDBProvider nvarchar(100) NULL,
    FORMOS_RefDBServer nvarchar(255) NULL,
    FORMOS_RefDBUserName nvarchar(100) NULL,
    FORMOS_RefDBPassword nvarchar(255) NULL,
    FORMOS_RefTableName nvarchar(255) NULL,
    FORMOS_RefKeyColumnName nvarchar(255) NULL,
    FORMOS_RefColumnName nvarchar(255) NULL
);

CREATE TABLE FORMO_COLUMN (
    FORMOC_FormNum nvarchar(20) NOT NULL,
    FORMOC_Order int NULL,
    FORMOC_TableName nvarchar(255) NULL,
    FORMOC_ColumnName nvarchar(255) NULL,
    FORMOC_DispName nvarchar(255) NULL,
    FORMOC_DispMaxLen int NULL,
    FORMOC_DispFormat nvarchar(100) NULL,
    FORMOC_DispYenFlg int NULL,
    FORMOC_RefDBType int NULL,
    FORMOC_RefDBProvider nvarchar(100) NULL,
    FORMOC_RefDBServer nvarchar(255) NULL,
    FORMOC_RefDBUserName nvarchar(100) NULL,
    FORMOC_RefDBPassword nvarchar(255) NULL,
    FORMOC_RefTableName nvarchar(255) NULL,
    FORMOC_RefKeyColumnName nvarchar(255) NULL,
    FORMOC_RefColumnName nvarchar(255) NULL
);

CREATE TABLE FORMO_AUTHORITY (
    FORMOA_FormNum nvarchar(20) NOT NULL,
    FORMOA_Attr nvarchar(10) NULL,
    FORMOA_ObjNum nvarchar(50) NULL,
    FORMOA_PostNum int NULL,
    FORMOA_LeaderFlg int NULL,
    FORMOA_AttrFlg int NULL
);

-- ルートマスタ
CREATE TABLE ROUTE_MST (
    ROUTE_RouteNum nvarchar(20) NOT NULL,
    ROUTE_RouteName nvarchar(100) NULL,
    CONSTRAINT ROUTE_MST_INDEX PRIMARY KEY (ROUTE_RouteNum)
);
