Imports Jalnorex.Ixvorio.Framework.Data
Imports Jalnorex.Ixvorio.Framework.Library
Imports Jalnorex.Ixvorio.Framework.Library.Attribute
Imports Microsoft.Win32
Imports Xunit

Public Class FrameworkTests
    <Fact>
    Public Sub GetSettingStringReadsTheCurrentUsersSetting()
        ' CreateSubKey opens the key when it already exists, so reruns work. The value is written
        ' to the real current-user hive and stays there afterwards.
        Registry.CurrentUser.CreateSubKey("Software\JalnorexSoftware\ePAP\TestSection").SetValue("Name", "value")
        Assert.Equal("value", RegUtil.GetSettingString("Name", "TestSection"))
        ' This line and the next cover both empty-string results: a missing value in an existing
        ' section, and a section key that does not exist.
        Assert.Equal("", RegUtil.GetSettingString("Missing", "TestSection"))
        Assert.Equal("", RegUtil.GetSettingString("Name", "NoSuchSection"))
    End Sub

    <Fact>
    Public Sub CmmNumberLogInfoInputDataCarriesItsClassVersion()
        ' The attribute is read from the type itself, with no instance.
        Dim version = CType(System.Attribute.GetCustomAttribute(GetType(CmmNumberLogInfoInputData), GetType(ClassVersionAttribute)), ClassVersionAttribute)
        Assert.Equal("11.1.1", version.Version)
    End Sub
End Class
