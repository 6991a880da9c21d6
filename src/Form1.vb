' Restores the form's position and size from appSettings when it loads, lists every appSettings
' key, and shows the value of the selected key when the read button is clicked. On closing it
' writes the current bounds back into the executable's .config file as XML, so
' ReadAndApplySettings can pick them up on the next start. A NameValueSectionHandler subclass is
' also defined that reads entries by the attributes SettingKey and SettingValue instead of the
' base handler's names.
Imports System.ComponentModel
Imports System.Xml
Imports System.Reflection
Imports System.Configuration

Public Class Form1
    Inherits System.Windows.Forms.Form

    <STAThread()> _
    Public Shared Sub Main()
        Application.Run(New Form1)
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ReadAndApplySettings()

        Dim settingString As String
        ' Enumerating the AppSettings collection yields its keys, not their values, so the list
        ' holds key names.
        For Each settingString In System.Configuration.ConfigurationSettings.AppSettings
            SettingList.Items.Add(settingString)
        Next

        If SettingList.Items.Count > 0 Then
            ' Only set when there are items, because index 0 is out of range on an empty list.
            SettingList.SelectedIndex = 0
        End If
    End Sub

    ' read position and size
    Private Sub ReadAndApplySettings()

        ' usual ways
        Dim positionString As String = System.Configuration.ConfigurationSettings.AppSettings("LastLeftTopPosition")
        Dim sizeString As String = System.Configuration.ConfigurationSettings.AppSettings("LastSize")

        Dim settingPieces As String() = Nothing
        If Not positionString Is Nothing Then
            ' The value must be two comma-separated integers, e.g. "100,50" gives x=100 and y=50.
            settingPieces = positionString.Split(","c)
            Dim x As Integer = Convert.ToInt32(settingPieces(0))
            Dim y As Integer = Convert.ToInt32(settingPieces(1))
            Me.Location = New Point(x, y)
        End If

        If Not sizeString Is Nothing Then
            settingPieces = sizeString.Split(","c)
            Dim width As Integer = Convert.ToInt32(settingPieces(0))
            Dim height As Integer = Convert.ToInt32(settingPieces(1))
            Me.Size = New Size(width, height)
        End If
    End Sub


    Private Sub Form1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        Dim config As XmlDocument = New XmlDocument
        ' With no resolver, loading the file does not resolve external references.
        config.XmlResolver = Nothing

        Dim configFile As String
        ' The config file sits beside the executable, e.g. "App.exe" gives "App.exe.config".
        configFile = Assembly.GetExecutingAssembly.Location & ".config"
        ' Without the file, nothing is saved.
        If Not System.IO.File.Exists(configFile) Then
            Exit Sub
        End If
        config.Load(configFile)

        ' save to config file
        Dim appSettings As XmlElement = config.SelectSingleNode("configuration/appSettings")
        If appSettings Is Nothing Then
            Exit Sub
        End If

        Dim xpath As String = "configuration/appSettings/add[@key='LastLeftTopPosition']"
        Dim settings As XmlNodeList = config.SelectNodes(xpath)
        Dim setting As XmlElement

        ' Only the first matching add element is updated.
        If settings.Count > 0 Then
            setting = settings(0)
        Else
            ' A new entry gets its key and an empty value attribute, which is filled in below.
            setting = config.CreateElement("add")

            Dim key As XmlAttribute = config.CreateAttribute("key")
            key.Value = "LastLeftTopPosition"
            setting.Attributes.SetNamedItem(key)

            Dim value As XmlAttribute = config.CreateAttribute("value")
            setting.Attributes.SetNamedItem(value)

            appSettings.AppendChild(setting)
        End If

        ' A minimized window's own bounds lie off screen, so its normal bounds are saved instead.
        Dim bounds As Rectangle = If(Me.WindowState = FormWindowState.Minimized, Me.RestoreBounds, Me.Bounds)
        ' Written as "Left,Top", e.g. "100,50", the same form ReadAndApplySettings splits.
        setting.Attributes("value").Value = String.Format("{0},{1}", bounds.Left, bounds.Top)

        xpath = "configuration/appSettings/add[@key='LastSize']"
        settings = config.SelectNodes(xpath)

        If settings.Count > 0 Then
            setting = settings(0)
        Else
            setting = config.CreateElement("add")

            Dim key As XmlAttribute = config.CreateAttribute("key")
            key.Value = "LastSize"
            setting.Attributes.SetNamedItem(key)

            Dim value As XmlAttribute = config.CreateAttribute("value")
            setting.Attributes.SetNamedItem(value)

            appSettings.AppendChild(setting)
        End If

        ' Uses the same bounds as the position, written as "Width,Height".
        setting.Attributes("value").Value = String.Format("{0},{1}", bounds.Width, bounds.Height)

        ' Saving rewrites the whole file with the changed document.
        config.Save(configFile)
    End Sub

    Private Sub btnRead_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRead.Click
        ' The list's text is the selected key name.
        ReadCurrentValue(SettingList.Text)
    End Sub

    Private Sub ReadCurrentValue(ByVal setting As String)
        Result.Text = System.Configuration.ConfigurationSettings.AppSettings(setting)
    End Sub

End Class

''' <summary>
''' Entries in a section handled by this class take their key from SettingKey and their value from
''' SettingValue.
''' </summary>
Public Class CustomNameValueSectionHandler
    Inherits NameValueSectionHandler

    Protected Overrides ReadOnly Property KeyAttributeName() As String
        Get
            Return "SettingKey"
        End Get
    End Property
    Protected Overrides ReadOnly Property ValueAttributeName() As String
        Get
            Return "SettingValue"
        End Get
    End Property
End Class
