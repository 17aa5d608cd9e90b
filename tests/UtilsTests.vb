Imports Velvetia.Core.Utils
Imports Xunit

Public Class UtilsTests

    ''' <summary>
    ''' SetAutoRun and GetAutoRun work on values under this key of the current user's registry.
    ''' </summary>
    Private Const RunKey As String = "Software\Microsoft\Windows\CurrentVersion\Run"

    <Fact>
    Public Sub AutoRunEntryIsSetReadAndRemoved()
        ' Mono's registry emulation (~/.mono/registry) starts without the Run key; Windows has it.
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(RunKey, False)
        ' With the key deleted, SetAutoRun reports failure and GetAutoRun gives an empty string
        ' instead of throwing.
        Assert.False(Registry.SetAutoRun("VelvetiaTest", "/opt/app.exe"))
        Assert.Equal(String.Empty, Registry.GetAutoRun("VelvetiaTest"))

        Microsoft.Win32.Registry.CurrentUser.CreateSubKey(RunKey).Close()
        Assert.True(Registry.SetAutoRun("VelvetiaTest", "/opt/app.exe"))
        Assert.Equal("/opt/app.exe", Registry.GetAutoRun("VelvetiaTest"))

        ' Setting an empty path still succeeds and leaves GetAutoRun empty.
        Assert.True(Registry.SetAutoRun("VelvetiaTest", ""))
        Assert.Equal(String.Empty, Registry.GetAutoRun("VelvetiaTest"))
    End Sub

    <Fact>
    Public Sub PasswordHasTheLengthAndDrawsOnAllCharacters()
        ' A length of zero gives an empty string.
        Assert.Equal(String.Empty, Security.GeneratePassword(0))
        Assert.Equal(12, Security.GeneratePassword(12).Length)

        Dim password As String = Security.GeneratePassword(3000)
        Assert.Matches("^[A-Za-z0-9]{3000}$", password)
        ' With 3000 characters each of the 62 letters and digits is expected at least once, so the
        ' distinct count checks that the whole set is drawn on.
        Assert.Equal(62, password.Distinct().Count())
    End Sub

End Class
