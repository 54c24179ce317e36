''' <summary>
''' Tests of Form1 run against a WMI repository text that UseWmi writes to a file and names in
''' WMI_REPOSITORY. ShowInfo writes the repository, shows the form and reads its grid back as
''' name-to-value pairs. The tests check the filled grid, the slot count when MemoryDevices is
''' absent, a message box when the repository can't be read, and the text ExecuteWQLQuery returns
''' for a query it can't parse.
''' </summary>
Public Class Form1Tests

    Private Shared Function ShowInfo(repository As String) As Dictionary(Of String, String)
        UseWmi(repository)
        Dim form As New Form1()
        form.Show()
        ' The empty new-row placeholder is skipped, and ToDictionary throws if two rows share a
        ' name.
        Return Grid(form).Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).
            ToDictionary(Function(r) CStr(r.Cells(0).Value), Function(r) CStr(r.Cells(1).Value))
    End Function

    <Fact>
    Public Sub InfoWindowFillsItsGridFromWmi()
        Dim shown As Dictionary(Of String, String) = ShowInfo(Genuine)

        Assert.Equal({"Usuario", "Sistema Operativo", "N° Serie", "Modelo", "Slots RAM", "RAM", "Procesador"}, shown.Keys)
        ' RAM sums the two Capacity values, 8589934592 + 4294967296 bytes, which is 12 GiB. Slots
        ' counts two modules against MemoryDevices=4.
        Assert.Equal({"EQUIPO\ana", "S.O: Windows 10 Pro 64 bits", "SN-4711", "Portatil 15", "2 / 4", "12 GB", CpuName}, shown.Values)
    End Sub

    <Fact>
    Public Sub SlotsRamIsTheModuleCountAloneWhenNoArrayReportsMemoryDevices()
        Assert.Equal("2", ShowInfo(Genuine.Replace("MemoryDevices=4", ""))("Slots RAM"))
    End Sub

    <Fact>
    Public Sub AWmiThatCannotBeReadIsReportedInAMessageBox()
        UseWmi(Genuine)
        ' WMI_REPOSITORY still names the deleted file, so every query's file read throws.
        File.Delete(Environment.GetEnvironmentVariable("WMI_REPOSITORY"))
        Dim boxes As Integer = 0
        ' A message box blocks Show until it closes, so this timer closes modal forms every 100 ms
        ' and counts them.
        Dim closer As New Timer With {.Interval = 100}
        AddHandler closer.Tick, Sub()
                                    For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToList()
                                        boxes += 1
                                        box.Close()
                                    Next
                                End Sub
        closer.Start()

        Dim form As New Form1()
        form.Show()

        closer.Stop()
        Assert.Equal(1, boxes)
        Assert.Equal(0, Grid(form).Rows.Count)
    End Sub

    <Fact>
    Public Sub ExecuteWQLQueryReturnsTheErrorTextForAQueryItCannotRead()
        UseWmi(Genuine)
        Assert.StartsWith("Error: ", New Form1().ExecuteWQLQuery("select from Win32_BIOS"))
    End Sub
End Class
