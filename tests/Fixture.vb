Imports System.Reflection
Imports System.Windows.Forms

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

    ''' <summary>Runs act while a timer closes each modal form it opens (a dialog or a message box); returns their titles.</summary>
    Public Function ClosingModals(ByVal act As Action) As List(Of String)
        Dim closed As New List(Of String)
        Using closer As New Timer With {.Interval = 200}
            AddHandler closer.Tick, Sub()
                                        For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(open) open.Modal).ToArray()
                                            closed.Add(f.Text)
                                            f.Close()
                                        Next
                                    End Sub
            closer.Start()
            act()
        End Using
        Return closed
    End Function

    ''' <summary>
    ''' Puts XMLData's file names back as they are before CreatePath, for a frmMain Load, which calls it
    ''' with the exe's folder: the output folder, as xunit.runner.json turns shadow copying off.
    ''' </summary>
    Public Sub LetLoadSetThePaths()
        For Each name As String In {"fileName", "cfilename"}
            Dim field As FieldInfo = GetType(XMLData).GetField(name, BindingFlags.NonPublic Or BindingFlags.Static)
            Dim value As String = field.GetValue(Nothing)
            field.SetValue(Nothing, "." & value.Substring(value.LastIndexOf("\")))
        Next
    End Sub

    ''' <summary>Adds a setting the way frmMain does (NewNameSetting) and makes it the current one.</summary>
    Public Function NewSetting() As String
        MainForm.NewNameSetting()
        Return MainForm.getValue_guid()
    End Function
End Module
