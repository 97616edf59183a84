''' <summary>
''' The WinApi module: words and bytes, pinned addresses, other programs' windows.
''' </summary>
Public Class WinApiTests

    Private Const BM_GETSTATE As Integer = &HF2
    Private Const BST_PUSHED As Integer = 4

    <Fact>
    Public Sub WordsAndBytesSplitAndJoin()
        ' LoWord keeps the low 16 bits: &H30005 gives 5.
        Assert.Equal(5, LoWord(&H30005))
        ' The 16 bits are read as signed, so &HFFFE gives -2.
        Assert.Equal(-2, LoWord(&HFFFE))
        Assert.Equal(3, HiWord(&H30004))
        Assert.Equal(-2, HiWord(&HFFFE0000))
        ' MakeDWord puts its first argument in the low word: 3 * 65536 + 5 = 196613.
        Assert.Equal(196613L, MakeDWord(5, 3))
        ' LoByte keeps the low 8 bits, &H34, and HiByte keeps the next 8, &H12.
        Assert.Equal(&H34L, LoByte(&H1234))
        Assert.Equal(&H12L, HiByte(&H1234))
    End Sub

    <Fact>
    Public Sub VarPtrGivesTheAddressOfTheData()
        ' Made in a lambda, arrays and addresses live in its closure, so no stack slot pins them while the collector runs.
        Dim holder As New List(Of Integer())
        Dim lowBits As Integer
        Dim address As IntPtr
        Dim pinInAnotherFrame As Action = Sub()
                                              holder.Add({11, 22, 33})
                                              holder.Add({44, 55})
                                              ' VarPtr returns the address as an Integer, while
                                              ' VarPtrIntPtr keeps the full IntPtr.
                                              lowBits = VarPtr(holder(0))
                                              address = VarPtrIntPtr(holder(1))
                                          End Sub
        pinInAnotherFrame()
        GC.Collect()
        Assert.Equal(lowBits, VarPtr(holder(0)))
        Assert.Equal(address, VarPtrIntPtr(holder(1)))
        ' The second Int32 lies at offset 4, so the address points at the element data and not at
        ' an array header.
        Assert.Equal(55, Marshal.ReadInt32(address, 4))
        ' VarPtr equals the first four bytes of the full address, which on a little-endian machine
        ' are its low 32 bits.
        Assert.Equal(BitConverter.ToInt32(BitConverter.GetBytes(address.ToInt64()), 0), VarPtr(holder(1)))
    End Sub

    <Fact>
    Public Sub AnotherProgramsWindowsAreListedReadAndClicked()
        ' "#32770" is the system dialog class, so the test builds a window that does not belong to
        ' any of its own forms.
        Dim dialog As Integer = CreateWindowEx(0, "#32770", "Render", WS_OVERLAPPEDWINDOW, 0, 0, 300, 100, IntPtr.Zero, IntPtr.Zero, IntPtr.Zero, IntPtr.Zero)
        Dim ok As Integer = CreateWindowEx(0, "Button", "OK", WS_CHILD, 0, 0, 80, 20, New IntPtr(dialog), IntPtr.Zero, IntPtr.Zero, IntPtr.Zero)
        Dim cancel As Integer = CreateWindowEx(0, "Button", "Cancel", WS_CHILD, 90, 0, 80, 20, New IntPtr(dialog), IntPtr.Zero, IntPtr.Zero, IntPtr.Zero)

        Dim children() As IntPtr = GetWindows(dialog)
        ' GetWindows lists the children in the order they were created.
        Assert.Equal({New IntPtr(ok), New IntPtr(cancel)}, children)
        Assert.Equal({"OK", "Cancel"}, children.Select(Function(child) GetWindowText(child)))
        ClickButton(children(0))
        ' Only the clicked button reports BST_PUSHED, and the other button stays at 0.
        Assert.Equal({BST_PUSHED, 0}, children.Select(Function(child) SendMessage(child, BM_GETSTATE, 0, 0)))
    End Sub
End Class
