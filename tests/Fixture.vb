''' <summary>
''' All tests share one settings folder (XMLData.CreatePath may run once a process): the test output
''' folder, which holds the stand-in's TwiSettings.xml. Tests run one at a time.
''' </summary>
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module Fixture
    Private ready As Boolean = False

    ''' <summary>Points XMLData at the output folder and removes TweetSettings.xml.</summary>
    Public Sub FreshSettings()
        If Not ready Then
            XMLData.CreatePath(AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c, "\"c))
            ready = True
        End If
        File.Delete(SettingsFile)
    End Sub

    Public ReadOnly Property SettingsFile As String
        Get
            Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TweetSettings.xml")
        End Get
    End Property

    ''' <summary>frmMain's default instance, as the dialogs and ShortUrl/TwiTag reach it.</summary>
    Public ReadOnly Property MainForm As frmMain
        Get
            Return Global.Twitter.My.MyProject.Forms.frmMain
        End Get
    End Property

    ''' <summary>Adds a setting the way frmMain does (NewNameSetting) and makes it the current one.</summary>
    Public Function NewSetting() As String
        MainForm.NewNameSetting()
        Return MainForm.getValue_guid()
    End Function
End Module
