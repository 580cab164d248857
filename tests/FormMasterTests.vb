Imports FENDADEX.EV.AF.Form.Master
Imports FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster

Public Class FormMasterTests
    <Fact>
    Public Sub ConnectStringPerDatabaseAndAuth()
        Assert.Equal("Provider=SQLOLEDB;server=S;uid=U;pwd=P;Initial Catalog=D;", mGetConnectString(enumDBType.SQLServer, " S ", "U", "P", "D", enumRefDBAuthType.AuthSQL))
        Assert.Equal("Provider=SQLOLEDB;server=S;Integrated Security=SSPI;", mGetConnectString(enumDBType.SQLServer, "S", "U", "P", "", enumRefDBAuthType.AuthWindows))
        Assert.Equal("Provider=OraOLEDB.ORACLE;DATA Source=S;User ID=U;Password=P;", mGetConnectString(enumDBType.Oracle, "S", "U", "P", "D", enumRefDBAuthType.AuthSQL))
        Assert.Equal("Provider=IBMDADB2;Data Source=D;Location=S;UID=U;PWD=P", mGetConnectString(enumDBType.DB2, "S", "U", "P", "D", enumRefDBAuthType.AuthSQL))
    End Sub
End Class
