''' <summary>
''' Jobs 9 and 10 of the WinApi module: words and bytes, and pinned addresses.
''' </summary>
Public Class WinApiTests

    <Fact>
    Public Sub WordsAndBytesSplitAndJoin()
        Assert.Equal(5, LoWord(&H30005))
        Assert.Equal(-2, LoWord(&HFFFE))
        Assert.Equal(3, HiWord(&H30004))
        Assert.Equal(-2, HiWord(&HFFFE0000))
        Assert.Equal(196613L, MakeDWord(5, 3))
        Assert.Equal(&H34L, LoByte(&H1234))
        Assert.Equal(&H12L, HiByte(&H1234))
    End Sub

    <Fact>
    Public Sub VarPtrGivesTheAddressOfTheData()
        Dim data() As Integer = {11, 22, 33}
        Dim pin As GCHandle = GCHandle.Alloc(data, GCHandleType.Pinned)
        Try
            Dim address As IntPtr = VarPtrIntPtr(data)
            Assert.Equal(pin.AddrOfPinnedObject(), address)
            Assert.Equal(22, Marshal.ReadInt32(address, 4))
            Assert.Equal(BitConverter.ToInt32(BitConverter.GetBytes(address.ToInt64()), 0), VarPtr(data))
        Finally
            pin.Free()
        End Try
    End Sub
End Class
