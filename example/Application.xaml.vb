Imports System.Configuration
Imports CKRBASELIBRARY

Class Application

    ''' <summary>
    ''' 接続情報をApp.configから設定する(コントロールは作成時にDBを読むため、画面を開く前に行う)
    ''' </summary>
    Private Sub Application_Startup(sender As Object, e As StartupEventArgs) Handles Me.Startup
        ' ConnectionStrings returns Nothing for a name missing from App.config, so each of these
        ' lines would then throw a NullReferenceException during Startup; all three names must be
        ' present.
        ELREZOConnectionInfo.ConnectionStringCom = ConfigurationManager.ConnectionStrings("Com").ConnectionString
        ELREZOConnectionInfo.ConnectionStringKei = ConfigurationManager.ConnectionStrings("Kei").ConnectionString
        ELREZOConnectionInfo.ConnectionStringJuk = ConfigurationManager.ConnectionStrings("Juk").ConnectionString
    End Sub

End Class
