Public Class Form1Tests

    Private Shared Function ShowInfo(repository As String) As Dictionary(Of String, String)
        UseWmi(repository)
        Dim form As New Form1()
        form.Show()
        Return Grid(form).Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).
            ToDictionary(Function(r) CStr(r.Cells(0).Value), Function(r) CStr(r.Cells(1).Value))
    End Function

    <Fact>
    Public Sub InfoWindowFillsItsGridFromWmi()
        Dim shown As Dictionary(Of String, String) = ShowInfo(Genuine)

        Assert.Equal({"Usuario", "Sistema Operativo", "N° Serie", "Modelo", "Slots RAM", "RAM", "Procesador"}, shown.Keys)
        Assert.Equal({"EQUIPO\ana", "S.O: Windows 10 Pro 64 bits", "SN-4711", "Portatil 15", "2 / 4", "12 GB", CpuName}, shown.Values)
    End Sub

    <Fact>
    Public Sub SlotsRamIsTheModuleCountAloneWhenNoArrayReportsMemoryDevices()
        Assert.Equal("2", ShowInfo(Genuine.Replace("MemoryDevices=4", ""))("Slots RAM"))
    End Sub

    <Fact>
    Public Sub ExecuteWQLQueryReturnsTheErrorTextForAQueryItCannotRead()
        UseWmi(Genuine)
        Assert.StartsWith("Error: ", New Form1().ExecuteWQLQuery("select from Win32_BIOS"))
    End Sub
End Class
