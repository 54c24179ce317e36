''' <summary>
''' Tests of Verificando against a tests-own WMI repository and CentralProcessor registry keys
''' written by UseWmi and UseCores. The form is reached either through Form1's menu or directly. The
''' tests then read the per-core grid, the core-check label and the lines of lblResultado. A Theory
''' edits the Genuine text once per suspicion reason. The last test checks that the menu brings the
''' info window back.
''' </summary>
Public Class VerificandoTests

    ''' <summary>lblResultado's lines: WMI, PNP, Kernel, Regedit, the verdict, the SKUs.</summary>
    Private Shared Function Result(form As Form) As String()
        ' StringSplitOptions.None keeps empty lines, so the verdict stays at index 4 even when an
        ' earlier line is blank.
        Return form.Controls("lblResultado").Text.Split({vbCrLf}, StringSplitOptions.None)
    End Function

    Private Shared Function ShowVerificando() As Verificando
        Dim form As New Verificando()
        form.Show()
        Return form
    End Function

    <Fact>
    Public Sub VerificarProcesadorShowsTheCoresAndAGenuineVerdict()
        UseWmi(Genuine)
        UseCores(CpuName, CpuName)
        Dim info As New Form1()
        info.Show()
        ' Forms from earlier tests stay open, so the ones already present are recorded and Except
        ' finds the single new window.
        Dim others As List(Of Verificando) = Application.OpenForms.OfType(Of Verificando)().ToList()

        MenuItem(info, "HerramientasToolStripMenuItem", "VerificarProcesadorToolStripMenuItem").PerformClick()

        Dim form As Verificando = Application.OpenForms.OfType(Of Verificando)().Except(others).Single()
        Assert.True(form.Visible)
        Assert.False(info.Visible)
        Dim rows As Object()() = Grid(form).Rows.Cast(Of DataGridViewRow)().
            Select(Function(r) r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) c.Value).ToArray()).ToArray()
        ' Each row holds the key number, the three registry strings, ~MHz as text and "Sí" because
        ' both cores share one model.
        Assert.Equal({New Object() {"0", CpuName, "GenuineIntel", "Intel64 Family 6 Model 42 Stepping 7", "2195", "Sí"},
                      New Object() {"1", CpuName, "GenuineIntel", "Intel64 Family 6 Model 42 Stepping 7", "2195", "Sí"}}, rows)
        Assert.Equal("Todos los núcleos reportan el mismo modelo/CPUID. (OK)", form.Controls("lblCPUCheck").Text)
        Assert.Equal({"WMI: " & CpuName & " | GenuineIntel | PID=BFEBFBFF000206A7",
                      "PNP: ACPI\GENUINEINTEL_-_INTEL64_FAMILY_6_MODEL_42_-_INTEL(R)_CORE(TM)_I7-2670QM_CPU_@_2.20GHZ\_0"},
                     Result(form).Take(2))
        ' Architecture and logical count depend on the host, so this line is matched by pattern,
        ' not by exact text.
        Assert.Matches("^Kernel: Arch=(x64|x86|ARM|ARM64) \| Logical=" & Environment.ProcessorCount & "$", Result(form)(2))
        Assert.Equal({"Regedit: " & CpuName, "✅ Genuino", "SKU WMI=I7-2670QM | SKU PNP/ACPI=I7-2670QM"}, Result(form).Skip(3))
    End Sub

    <Fact>
    Public Sub ACoreWhoseDataDiffersIsMarked()
        UseWmi(Genuine)
        ' The third core's name differs from the first, so it gets "No" and the warning counts one
        ' core.
        UseCores(CpuName, CpuName, "Intel(R) Core(TM) i3-2310M CPU @ 2.10GHz")

        Dim form As Verificando = ShowVerificando()

        Assert.Equal({"Sí", "Sí", "No"}, Grid(form).Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells("Coincide").Value))
        Assert.Equal("Advertencia: hay 1 núcleo(s) con datos distintos al modelo base.", form.Controls("lblCPUCheck").Text)
    End Sub

    ''' <summary>
    ''' Each case replaces text in Genuine. The first case empties ProcessorId. The second drops the
    ''' vendor from the ACPI device ID. The third leaves WMI unchanged and changes only the registry
    ''' name. The fourth renames the WMI CPU while the PNP ID still carries I7-2670QM.
    ''' </summary>
    <Theory>
    <InlineData("ProcessorId=BFEBFBFF000206A7", "ProcessorId=", CpuName, "WMI devolvió Manufacturer/ProcessorId vacío.")>
    <InlineData("ACPI\GENUINEINTEL_-_", "ACPI\", CpuName, "PNPDeviceID no coincide con el fabricante reportado por WMI.")>
    <InlineData("", "", "Intel(R) Pentium(R) CPU B960 @ 2.20GHz", "Nombre en Registro difiere notablemente del nombre WMI.")>
    <InlineData("i7-2670QM CPU @ 2.20GHz", "i7-3770K CPU @ 3.50GHz", CpuName, "WMI (I7-3770K) ≠ PNP/ACPI (I7-2670QM). Posible falsificación del nombre.")>
    Public Sub EachSuspicionReasonIsGiven(wmiText As String, replacement As String, registryName As String, reason As String)
        UseWmi(If(wmiText = "", Genuine, Genuine.Replace(wmiText, replacement)))
        UseCores(registryName)

        Assert.Equal("⚠️ SOSPECHOSO: " & reason, Result(ShowVerificando())(4))
    End Sub

    <Fact>
    Public Sub MenuItemBringsTheInfoWindowBack()
        UseWmi(Genuine)
        UseCores(CpuName)
        ' Every open form is hidden first, so exactly one visible Form1 afterwards can only come
        ' from the menu click.
        For Each open As Form In Application.OpenForms.Cast(Of Form)().ToList()
            open.Hide()
        Next
        Dim form As Verificando = ShowVerificando()

        MenuItem(form, "MenuToolStripMenuItem").PerformClick()

        Assert.False(form.Visible)
        Assert.Single(Application.OpenForms.OfType(Of Form1)(), Function(f) f.Visible)
    End Sub
End Class
