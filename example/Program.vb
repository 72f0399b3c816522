' A caller's program: writes, reads and deletes values under HKEY_CURRENT_USER\Software\ZenvaVex\Example.
Module Program
    Sub Main()
        ' Every call below names the same subkey, so all values land in Software\ZenvaVex\Example
        ' under the current user.
        Const cst_strSubKey As String = "Example"
        Dim objReg As New edtRegistryD

        Console.WriteLine("gfnc_blnSetRegistry Name = ""ZenvaVex"": " & objReg.gfnc_blnSetRegistry(cst_strSubKey, "Name", "ZenvaVex"))
        Console.WriteLine("gfnc_blnSetRegistry Count = 42: " & objReg.gfnc_blnSetRegistry(cst_strSubKey, "Count", 42))
        Console.WriteLine("gfnc_strRegistry Name: " & objReg.gfnc_strRegistry(cst_strSubKey, "Name"))
        Console.WriteLine("gfnc_intRegistry Count: " & objReg.gfnc_intRegistry(cst_strSubKey, "Count"))
        Console.WriteLine("gfnc_blnDelRegistryValue Name: " & objReg.gfnc_blnDelRegistryValue(cst_strSubKey, "Name"))
        ' The quotes make an empty result visible, since reading a deleted value gives "" rather
        ' than failing.
        Console.WriteLine("gfnc_strRegistry Name after delete: """ & objReg.gfnc_strRegistry(cst_strSubKey, "Name") & """")
        ' Removing the subkey also takes away Count, which was never deleted on its own.
        Console.WriteLine("gfnc_blnDelRegistrySubKey: " & objReg.gfnc_blnDelRegistrySubKey(cst_strSubKey))
    End Sub
End Module
