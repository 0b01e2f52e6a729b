Option Compare Text

Imports ZalvariaUtil

Partial Public NotInheritable Class SplashScreen1

    ''' <summary>
    ''' VB treats a Nothing string as equal to "", so a null title also takes the fallback branch.
    ''' </summary>
    Private Sub SplashScreen1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' 设置对话框的标题以匹配应用程序标题  
        If My.Application.Info.Title <> "" Then
            ApplicationTitle.Text = My.Application.Info.Title
        Else
            ' 如果应用程序标题缺失，则使用应用程序的名称，而不是程序集名称  
            ApplicationTitle.Text = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If
        ' 版本信息
        Version.Text = Tools.GetApplicationVersionStr()
        ' 版权信息  
        Copyright.Text = My.Application.Info.Copyright
    End Sub

End Class
