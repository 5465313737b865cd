Partial Public NotInheritable Class SplashScreen1

    ''' <summary>
    ''' Version.Text from the designer is the format string, so version 2.3.7 shows as "Version
    ''' 2.3.7". The revision number is dropped.
    ''' </summary>
    Private Sub SplashScreen1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        'Set up the dialog text at runtime according to the application's assembly information.  

        'Application title
        ApplicationTitle.Text = My.Application.Info.Title

        'Format version information using the text in the Version control
        Version.Text = System.String.Format(Version.Text, My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build)

        'Copyright info
        Copyright.Text = My.Application.Info.Copyright

    End Sub

End Class
