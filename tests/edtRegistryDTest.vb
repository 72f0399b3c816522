Imports Microsoft.Win32
Imports Xunit

' Every test works under a subkey of its own below Software\ZenvaVex\Tests, removed after each test.
Public Class edtRegistryDTest
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so this field is never shared
    ''' between tests.
    ''' </summary>
    Private ReadOnly mobjReg As New edtRegistryD

    Public Sub Dispose() Implements IDisposable.Dispose
        ' xUnit calls Dispose after each test, and False keeps DeleteSubKeyTree from throwing when
        ' no Tests key was left behind.
        Registry.CurrentUser.DeleteSubKeyTree("Software\ZenvaVex\Tests", False)
    End Sub

    <Fact>
    Public Sub WritesAndReadsText()
        Assert.True(mobjReg.gfnc_blnSetRegistry("Tests\Text\New", "Name", "値"))
        Assert.Equal("値", mobjReg.gfnc_strRegistry("Tests\Text\New", "Name"))
        ' The registry API is read directly here, because the read method alone cannot show that
        ' text was stored as String.
        Assert.Equal(RegistryValueKind.String, Registry.CurrentUser.OpenSubKey("Software\ZenvaVex\Tests\Text\New").GetValueKind("Name"))
    End Sub

    <Fact>
    Public Sub WritesAndReadsNumber()
        Assert.True(mobjReg.gfnc_blnSetRegistry("Tests\Number", "Count", 42))
        Assert.Equal(42, mobjReg.gfnc_intRegistry("Tests\Number", "Count"))
        Assert.Equal("42", mobjReg.gfnc_strRegistry("Tests\Number", "Count"))
        ' An Integer argument is stored as a DWord, yet gfnc_strRegistry still reads it back as
        ' the text "42".
        Assert.Equal(RegistryValueKind.DWord, Registry.CurrentUser.OpenSubKey("Software\ZenvaVex\Tests\Number").GetValueKind("Count"))
        ' Digits written as text are converted by gfnc_intRegistry, so "17" reads as 17.
        mobjReg.gfnc_blnSetRegistry("Tests\Number", "Digits", "17")
        Assert.Equal(17, mobjReg.gfnc_intRegistry("Tests\Number", "Digits"))
    End Sub

    <Fact>
    Public Sub DeletesOneValue()
        mobjReg.gfnc_blnSetRegistry("Tests\Value", "Gone", "a")
        mobjReg.gfnc_blnSetRegistry("Tests\Value", "Kept", "b")
        Assert.True(mobjReg.gfnc_blnDelRegistryValue("Tests\Value", "Gone"))
        ' A deleted value reads back as an empty string, while the sibling value must survive.
        Assert.Equal("", mobjReg.gfnc_strRegistry("Tests\Value", "Gone"))
        Assert.Equal("b", mobjReg.gfnc_strRegistry("Tests\Value", "Kept"))
    End Sub

    <Fact>
    Public Sub DeletesNestedSubKey()
        mobjReg.gfnc_blnSetRegistry("Tests\Tree\B", "Kept", "b")
        mobjReg.gfnc_blnSetRegistry("Tests\Tree\B\C\D", "Gone", "d")
        ' Deleting C must also remove its child D and D's value, while the parent B keeps its own
        ' value.
        Assert.True(mobjReg.gfnc_blnDelRegistrySubKey("Tests\Tree\B\C"))
        Assert.Equal("", mobjReg.gfnc_strRegistry("Tests\Tree\B\C\D", "Gone"))
        Assert.Null(Registry.CurrentUser.OpenSubKey("Software\ZenvaVex\Tests\Tree\B\C"))
        Assert.Equal("b", mobjReg.gfnc_strRegistry("Tests\Tree\B", "Kept"))
    End Sub

    <Fact>
    Public Sub MissingOrWrongGivesEmptyZeroOrFalse()
        Assert.Equal("", mobjReg.gfnc_strRegistry("Tests\Missing", "Name"))
        Assert.Equal(0, mobjReg.gfnc_intRegistry("Tests\Missing", "Name"))
        mobjReg.gfnc_blnSetRegistry("Tests\Wrong", "Text", "abc")
        ' Text that is not a number reads as 0, the same as a missing value.
        Assert.Equal(0, mobjReg.gfnc_intRegistry("Tests\Wrong", "Text"))
        Assert.False(mobjReg.gfnc_blnDelRegistryValue("Tests\Missing", "Name"))
        Assert.False(mobjReg.gfnc_blnDelRegistrySubKey("Tests\Missing\Sub"))
    End Sub

    <Fact>
    Public Sub TrailingReverseSolidusNamesSameKey()
        ' A trailing reverse solidus names the same key as the bare path, both for writing and for
        ' both kinds of delete.
        Assert.True(mobjReg.gfnc_blnSetRegistry("Tests\Solidus\", "Name", "a"))
        Assert.Equal("a", mobjReg.gfnc_strRegistry("Tests\Solidus", "Name"))
        Assert.True(mobjReg.gfnc_blnDelRegistryValue("Tests\Solidus\", "Name"))
        Assert.Equal("", mobjReg.gfnc_strRegistry("Tests\Solidus", "Name"))
        mobjReg.gfnc_blnSetRegistry("Tests\Solidus\Sub", "Name", "b")
        Assert.True(mobjReg.gfnc_blnDelRegistrySubKey("Tests\Solidus\Sub\"))
        Assert.Null(Registry.CurrentUser.OpenSubKey("Software\ZenvaVex\Tests\Solidus\Sub"))
        ' "" and "\" name the same key, Software\ZenvaVex itself.
        Assert.True(mobjReg.gfnc_blnSetRegistry("", "TestsRoot", "r"))
        Assert.Equal("r", mobjReg.gfnc_strRegistry("\", "TestsRoot"))
        ' This value sits in Software\ZenvaVex itself, outside Tests, so Dispose would not remove
        ' it and the test deletes it here.
        Assert.True(mobjReg.gfnc_blnDelRegistryValue("", "TestsRoot"))
        Assert.Equal("", mobjReg.gfnc_strRegistry("", "TestsRoot"))
    End Sub
End Class
