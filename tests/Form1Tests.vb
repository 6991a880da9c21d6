' Each test launches Form1 as the program does, in an AppDomain of its own (see Launch), and
' leaves AppSettingsVB.exe.config as it found it.
Public Class Form1Tests
    Implements IDisposable

    Private ReadOnly original As String = File.ReadAllText(Launch.ConfigFile)

    Public Sub Dispose() Implements IDisposable.Dispose
        File.WriteAllText(Launch.ConfigFile, original)
    End Sub

    Private Shared Sub WriteConfig(ByVal appSettings As String)
        File.WriteAllText(Launch.ConfigFile, "<configuration>" & appSettings & "</configuration>")
    End Sub

    Private Shared Function Saved(ByVal key As String) As String()
        Dim config As New XmlDocument
        config.Load(Launch.ConfigFile)
        Return config.SelectNodes("configuration/appSettings/add[@key='" & key & "']/@value").Cast(Of XmlNode).Select(Function(n) n.Value).ToArray()
    End Function

    <Fact>
    Public Sub MainOpensTheWindow()
        Assert.Equal("AppSettings Tester", Launch.Open().Main())
    End Sub

    <Fact>
    Public Sub WindowTakesSavedPositionAndSize()
        WriteConfig("<appSettings><add key='LastLeftTopPosition' value='50,60'/><add key='LastSize' value='300,200'/></appSettings>")
        Assert.Equal(New Object() {New Point(50, 60), New Size(300, 200)}, Launch.Open().Run(Function(f) New Object() {f.Location, f.Size}))
    End Sub

    <Fact>
    Public Sub MissingKeyKeepsDesignerPlacement()
        WriteConfig("<appSettings/>")
        Dim designer As Point = Launch.Open().Run(Function(f) f.Location)
        WriteConfig("<appSettings><add key='LastSize' value='300,200'/></appSettings>")
        Assert.Equal(designer, Launch.Open().Run(Function(f) f.Location))
    End Sub

    <Fact>
    Public Sub ListsKeysWithTheFirstSelected()
        Dim list As Object() = Launch.Open().Run(Function(f) New Object() {
            CType(f.Controls("SettingList"), ComboBox).Items.Cast(Of String).ToArray(), f.Controls("SettingList").Text})
        Assert.Equal(New String() {"Greeting", "MaxItems"}, list(0))
        Assert.Equal("Greeting", list(1))
    End Sub

    <Fact>
    Public Sub ReadShowsTheSelectedValue()
        Assert.Equal("10", Launch.Open().Run(Function(f)
                                                  CType(f.Controls("SettingList"), ComboBox).SelectedIndex = 1
                                                  CType(f.Controls("btnRead"), Button).PerformClick()
                                                  Return f.Controls("Result").Text
                                              End Function))
    End Sub

    <Fact>
    Public Sub ClosingSavesPlacementForTheNextLaunch()
        WriteConfig("<appSettings><add key='LastSize' value='1,1'/><add key='LastSize' value='2,2'/></appSettings>")
        Launch.Open().Run(Function(f)
                              f.Location = New Point(70, 80)
                              f.Size = New Size(320, 150)
                              f.Close()
                              Return Nothing
                          End Function)
        ' The first matching entry is updated, a missing one is added.
        Assert.Equal(New String() {"70,80"}, Saved("LastLeftTopPosition"))
        Assert.Equal(New String() {"320,150", "2,2"}, Saved("LastSize"))
        Assert.Equal(New Point(70, 80), Launch.Open().Run(Function(f) f.Location))
    End Sub

    <Fact>
    Public Sub ClosingSavesNothingWithoutAppSettings()
        WriteConfig("")
        Launch.Open().Run(Function(f)
                              f.Close()
                              Return Nothing
                          End Function)
        Assert.Equal("<configuration></configuration>", File.ReadAllText(Launch.ConfigFile))
        ' Nor without the file itself, and closing doesn't fail.
        File.Delete(Launch.ConfigFile)
        Launch.Open().Run(Function(f)
                              f.Close()
                              Return Nothing
                          End Function)
        Assert.False(File.Exists(Launch.ConfigFile))
    End Sub

    <Fact>
    Public Sub CustomSectionYieldsSettingKeyValuePairs()
        Dim section As NameValueCollection = Launch.Open().Run(Function(f) New NameValueCollection(CType(ConfigurationSettings.GetConfig("customSettings"), NameValueCollection)))
        Assert.Equal(New String() {"Colour", "Shape"}, section.AllKeys)
        Assert.Equal("Blue", section("Colour"))
        Assert.Equal("Circle", section("Shape"))
    End Sub

End Class

' A launch of the program: a new AppDomain whose configuration file is AppSettingsVB.exe.config,
' read afresh as by a new process, since ConfigurationSettings keeps what it loaded.
Public Class Launch
    Inherits MarshalByRefObject

    ' The file that Form1 saves into, beside AppSettingsVB.exe (the runner's own domain may load a shadow copy).
    Public Shared ReadOnly ConfigFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AppSettingsVB.exe.config")

    Public Shared Function Open() As Launch
        Dim setup As New AppDomainSetup With {.ApplicationBase = AppDomain.CurrentDomain.BaseDirectory, .ConfigurationFile = ConfigFile}
        Dim domain As AppDomain = AppDomain.CreateDomain("AppSettingsVB", Nothing, setup)
        Return domain.CreateInstanceAndUnwrap(GetType(Launch).Assembly.FullName, GetType(Launch).FullName)
    End Function

    ' Runs Form1.Main, as the start command does, and gives the title of the window it opened.
    Public Function Main() As String
        Dim title As String = Nothing
        AddHandler Application.Idle, Sub()
                                         title = Application.OpenForms(0).Text
                                         Application.Exit()
                                     End Sub
        Form1.Main()
        Return title
    End Function

    ' Shows a Form1 in this launch's domain and runs test on it.
    Public Function Run(ByVal test As Func(Of Form1, Object)) As Object
        Dim form As New Form1
        form.Show()
        Return test(form)
    End Function
End Class
