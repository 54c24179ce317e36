' A Windows form that checks whether the processor identity reported by Windows is consistent
' across several sources. On load it fills a grid with one row per processor subkey in the
' registry and flags rows whose name, vendor or identifier differ from the first row. It then
' compares registry core 0, WMI Win32_Processor, WMI processor PnP device IDs and
' GetNativeSystemInfo. Every failed check sets a shared suspicious flag and adds a reason, and all
' sources plus the verdict are written to lblResultado. Closing the form ends the process, while
' the menu item only hides it and shows Form1.
Option Strict Off
Option Explicit On
Option Infer Off

Imports Microsoft.Win32

Imports System.Management
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions


Public Class Verificando
    ''' <summary>
    ''' Fills SYSTEM_INFO by reference with the machine's native architecture, which can differ from
    ''' the process bitness when a 32-bit process runs on a 64-bit OS.
    ''' </summary>
    <DllImport("kernel32.dll")>
    Private Shared Sub GetNativeSystemInfo(ByRef lpSystemInfo As SYSTEM_INFO)
    End Sub

    ''' <summary>
    ''' Sequential layout makes the fields map by position onto the native structure, so field order
    ''' and widths must not change or later fields would read the wrong bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Private Structure SYSTEM_INFO
        Public wProcessorArchitecture As UInt16 ' enum (9=x64, 0=x86, 5=ARM, 12=ARM64, 6=IA64)
        Public wReserved As UInt16
        Public dwPageSize As Int32
        Public lpMinimumApplicationAddress As IntPtr
        Public lpMaximumApplicationAddress As IntPtr
        Public dwActiveProcessorMask As IntPtr
        Public dwNumberOfProcessors As Int32
        Public dwProcessorType As Int32
        Public dwAllocationGranularity As Int32
        Public wProcessorLevel As UInt16 ' Stepping/familia (varía por fabricante)
        Public wProcessorRevision As UInt16
    End Structure

    Private Structure KernelCpuInfo
        Public Arch As String ' x64, x86, ARM, ARM64, etc.
        Public Level As Integer
        Public Revision As Integer
        Public LogicalCount As Integer
    End Structure

    Public Structure CpuInfo
        Public Name As String
        Public Manufacturer As String
        Public ProcessorId As String
        Public Cores As Integer
        Public Logical As Integer
        Public MaxMHz As Integer
    End Structure

    ''' <summary>
    ''' Turns the native architecture code into a label; an unknown code keeps its number, so 7
    ''' gives "Desconocida (7)". VerificarCPU compares Arch to the literal "x86", so the labels must
    ''' stay exactly as written.
    ''' </summary>
    Private Function GetCpuKernelInfo() As KernelCpuInfo
        Dim si As New SYSTEM_INFO
        GetNativeSystemInfo(si)

        Dim archStr As String
        Select Case si.wProcessorArchitecture
            Case 9 : archStr = "x64"
            Case 6 : archStr = "IA64"
            Case 0 : archStr = "x86"
            Case 5 : archStr = "ARM"
            Case 12 : archStr = "ARM64"
            Case Else : archStr = "Desconocida (" & si.wProcessorArchitecture & ")"
        End Select

        Return New KernelCpuInfo With {
            .Arch = archStr,
            .Level = si.wProcessorLevel,
            .Revision = si.wProcessorRevision,
            .LogicalCount = si.dwNumberOfProcessors
        }
    End Function

    ''' <summary>
    ''' Returns the PNPDeviceID of each PnP entity whose class is Processor, in query order; with no
    ''' such entities the list is empty and VerificarCPU shows "(sin PNP)".
    ''' </summary>
    Private Function GetCpuPnpIds() As List(Of String)
        Dim IDs As New List(Of String)

        Using searcher As New ManagementObjectSearcher(
"SELECT Name, PNPDeviceID, HardwareID FROM Win32_PnPEntity WHERE PNPClass = 'Processor'")
            For Each mo As ManagementObject In searcher.Get()
                IDs.Add(Convert.ToString(mo("PNPDeviceID")))
            Next
        End Using

        Return IDs
    End Function

    ''' <summary>
    ''' Only the first Win32_Processor instance is read, so on machines with several sockets the
    ''' others are ignored. If there are no instances, the texts stay empty and the counts 0.
    ''' </summary>
    Private Function GetCpuWmi() As CpuInfo
        ' The strings start as "" rather than Nothing because VerificarCPU calls IndexOf and
        ' Substring on them without null checks.
        Dim info As New CpuInfo With {.Name = "", .Manufacturer = "", .ProcessorId = ""}

        ' Nota: NumberOfCores y NumberOfLogicalProcessors pueden ser 0 en algunos equipos virtuales; el SO suele llenarlo.
        Using searcher As New ManagementObjectSearcher(
"SELECT Name, Manufacturer, ProcessorId, NumberOfCores, NumberOfLogicalProcessors, MaxClockSpeed FROM Win32_Processor")
            For Each mo As ManagementObject In searcher.Get()
                info.Name = Convert.ToString(mo("Name")).Trim()
                info.Manufacturer = Convert.ToString(mo("Manufacturer")).Trim()
                info.ProcessorId = Convert.ToString(mo("ProcessorId")).Trim()

                ' A missing property leaves its count at 0 instead of throwing on conversion.
                If mo("NumberOfCores") IsNot Nothing Then info.Cores = Convert.ToInt32(mo("NumberOfCores"))
                If mo("NumberOfLogicalProcessors") IsNot Nothing Then info.Logical = Convert.ToInt32(mo("NumberOfLogicalProcessors"))
                If mo("MaxClockSpeed") IsNot Nothing Then info.MaxMHz = Convert.ToInt32(mo("MaxClockSpeed"))

                'Salimos al primer CPU encontrado
                Exit For
            Next
        End Using

        Return info
    End Function

    ' ---------- NORMALIZADORES ----------
    ' NOMBRE -> SKU de marca
    Private Function IntelSkuFromBrand(brand As String) As String
        ' Returns "" when nothing matches, for example for a non-Intel name, which turns off the
        ' SKU comparison in VerificarCPU. For "Intel(R) Core(TM) i7-2670QM CPU @ 2.20GHz" the
        ' groups are "i7" and "2670QM", giving "I7-2670QM".
        If String.IsNullOrEmpty(brand) Then Return ""

        Dim m As Match = Regex.Match(
            brand,
            "(i[3579])[-\s]?(\d{3,5}[A-Z]?\d*[A-Z]?)",
            RegexOptions.IgnoreCase
        )

        If m.Success Then
            ' Normaliza a estilo ACPI/hardware: i7-2670QM
            Return (m.Groups(1).Value & "-" & m.Groups(2).Value).Replace("--", "-").ToUpperInvariant()
        Else
            Return ""
        End If
    End Function

    ' PNP/ACPI -> SKU. Ej: M1015 → CPU8_i7-2670QM_
    Private Function IntelSkuFromPnp(pnp As String) As String
        ' The stricter pattern anchored on "CORE(TM)_" is tried first, and a looser one is used
        ' only if it fails. Both results are built as group1-hyphen-group2 in upper case, so they
        ' compare directly with IntelSkuFromBrand output.
        If String.IsNullOrEmpty(pnp) Then Return ""

        ' a) El patrón exacto:
        Dim m As Match = Regex.Match(
            pnp,
            "CORE\(TM\)_(i[3579])[-_\s]?(\d{3,5}[A-Z]?\d*[A-Z]?)",
            RegexOptions.IgnoreCase
        )

        If m.Success Then
            Return (m.Groups(1).Value & "-" & m.Groups(2).Value).Replace("_", "").ToUpperInvariant()
        End If

        ' b) Fallback: por si el texto es otro (por plataformas distintas)
        Dim m2 As Match = Regex.Match(
            pnp,
            "(i[3579])[-_\s]?(\d{3,5}[A-Z]?\d*[A-Z]?)",
            RegexOptions.IgnoreCase
        )

        If m2.Success Then
            Return (m2.Groups(1).Value & "-" & m2.Groups(2).Value).Replace("_", "").ToUpperInvariant()
        End If

        Return ""
    End Function

    Private Sub Verificando_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The grid is loaded before the verdict. Any exception that escapes, such as a failing WMI
        ' query in VerificarCPU, stops the remaining work and appears only in a message box.
        Try
            CargarCPUsEnGrid()
            VerificarCPU()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub CargarCPUsEnGrid()
        With DataGridView1
            ' Columns and rows are cleared first, so calling this again rebuilds the grid instead
            ' of duplicating columns.
            .Columns.Clear()
            .Rows.Clear()

            .ReadOnly = True
            .RowHeadersVisible = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

            .Columns.Add("Nucleo", "Núcleo")
            .Columns.Add("Nombre", "ProcessorNameString")
            .Columns.Add("Vendor", "VendorIdentifier")
            .Columns.Add("Ident", "Identifier")
            .Columns.Add("MHz", "~MHz")
            .Columns.Add("Coincide", "Coincide")
        End With

        ' --- Leer Registro (vista x64/x86 según SO) ---
        Dim view As RegistryView = If(Environment.Is64BitOperatingSystem, RegistryView.Registry64, RegistryView.Registry32)

        ' The view follows the OS bitness, so a 32-bit process on 64-bit Windows still reads the
        ' native processor keys.
        Dim baseKey As RegistryKey = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, view)

        ' Detección de “mezcla” entre núcleos
        ' Bandera para mostrar si vemos algun nucleo con datos diferentes
        Dim refNombre As String = ""
        Dim refVendor As String = ""
        Dim refIdent As String = ""

        ' cuenta counts the rows added and drives the "first core" reference; diferencias counts
        ' rows that differ from that reference.
        Dim cuenta As Integer = 0
        Dim diferencias As Integer = 0

        Try
            Using cpuKey As RegistryKey = baseKey.OpenSubKey("HARDWARE\DESCRIPTION\System\CentralProcessor", False)
                If cpuKey Is Nothing Then
                    MessageBox.Show("No se encontró la clave CentralProcessor en el Registro.",
                                "Registro", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ' Leaving here skips the summary, so lblCPUCheck keeps its previous text.
                    Exit Sub
                End If

                ' Ordena numéricamente por el nombre de subclave (0,1,2,...)
                Dim coreNames As String() = cpuKey.GetSubKeyNames()
                ' Val reads the leading number, so subkeys sort as 0,1,2,…,10 rather than the
                ' string order 0,1,10,11,2.
                Array.Sort(coreNames, Function(a, b) Val(a).CompareTo(Val(b)))

                For Each coreName As String In coreNames
                    Using k As RegistryKey = cpuKey.OpenSubKey(coreName, False)
                        ' A subkey that cannot be opened adds no row and does not advance cuenta,
                        ' so the next opened core becomes the reference.
                        If k Is Nothing Then Continue For

                        Dim nombre As String = Convert.ToString(k.GetValue("ProcessorNameString", "")).Trim()
                        Dim vendor As String = Convert.ToString(k.GetValue("VendorIdentifier", "")).Trim()
                        Dim ident As String = Convert.ToString(k.GetValue("Identifier", "")).Trim()

                        ' Frecuencia típica: suele ser DWORD con nombre "~MHz"
                        Dim mhzStr As String = ""
                        Dim mhzObj = k.GetValue("~MHz", Nothing)
                        If mhzObj IsNot Nothing Then
                            Try
                                ' ~MHz is usually a DWORD; if it cannot be converted to an
                                ' integer, its text form is shown instead.
                                mhzStr = Convert.ToInt32(mhzObj).ToString()
                            Catch
                                mhzStr = Convert.ToString(mhzObj).Trim()
                            End Try
                        End If

                        ' Comparación con el primer núcleo
                        If cuenta = 0 Then
                            ' The first core that was read becomes the reference, so it always
                            ' matches itself and shows "Sí". Every other core is compared only
                            ' against it.
                            refNombre = nombre
                            refVendor = vendor
                            refIdent = ident
                        End If

                        ' Only name, vendor and identifier are compared, ignoring case, so cores
                        ' reporting different ~MHz values are never flagged.
                        Dim iguales As Boolean =
                        String.Equals(nombre, refNombre, StringComparison.OrdinalIgnoreCase) AndAlso
                        String.Equals(vendor, refVendor, StringComparison.OrdinalIgnoreCase) AndAlso
                        String.Equals(ident, refIdent, StringComparison.OrdinalIgnoreCase)

                        ' For example, with 8 cores where two have a different Identifier,
                        ' diferencias ends at 2 and the label warns about 2 cores.
                        If Not iguales Then diferencias += 1

                        DataGridView1.Rows.Add(
                        coreName,
                        nombre,
                        vendor,
                        ident,
                        mhzStr,
                        If(iguales, "Sí", "No")
                    )
                        cuenta += 1
                    End Using
                Next
            End Using

            If cuenta = 0 Then
                lblCPUCheck.Text = "No se detectaron núcleos lógicos en el Registro."
            ElseIf diferencias = 0 Then
                lblCPUCheck.Text = "Todos los núcleos reportan el mismo modelo/CPUID. (OK)"
            Else
                lblCPUCheck.Text = "Advertencia: hay " & diferencias & " núcleo(s) con datos distintos al modelo base."
            End If

        Catch ex As Exception
            ' Rows added before the failure stay in the grid; only the label reports the error.
            lblCPUCheck.Text = "Error leyendo Registro: " & ex.Message
        End Try
    End Sub

    Private Sub VerificarCPU()
        Dim reg_name As String = ""

        ' Registry failures are swallowed and reg_name stays "", which only disables the name
        ' comparison further down.
        Try
            Dim view As RegistryView = If(Environment.Is64BitOperatingSystem, RegistryView.Registry64, RegistryView.Registry32)
            Dim baseKey As RegistryKey = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, view)

            Using k0 As RegistryKey = baseKey.OpenSubKey("HARDWARE\DESCRIPTION\System\CentralProcessor\0", False)
                If k0 IsNot Nothing Then
                    reg_name = Convert.ToString(k0.GetValue("ProcessorNameString", "")).Trim()
                End If
            End Using
        Catch
        End Try

        ' These three queries are outside any Try, so their exceptions go up to the Load handler
        ' and lblResultado is not updated.
        Dim cpuWmi As CpuInfo = GetCpuWmi()
        Dim pnpIds As List(Of String) = GetCpuPnpIds()
        Dim kernelCpu As KernelCpuInfo = GetCpuKernelInfo()

        ' ---- VEREDICTO ----
        Dim sospechoso As Boolean = False
        Dim motivos As New List(Of String)

        ' Caso 1: WMI dice ProcessorId vacío (M1015 → vacío)
        If String.IsNullOrEmpty(cpuWmi.ProcessorId) OrElse String.IsNullOrEmpty(cpuWmi.Manufacturer) Then
            ' Either empty field is enough; the checks below still run, so reasons accumulate
            ' instead of stopping at the first one.
            sospechoso = True
            motivos.Add("WMI devolvió Manufacturer/ProcessorId vacío.")
        End If


        ' Caso 2A: Fabricante de la CPU
        Dim goodManufacturer As Boolean = False
        ' goodManufacturer starts False and becomes True only for an Intel or AMD manufacturer
        ' whose matching vendor string appears in some PnP ID. Any other manufacturer, including
        ' an empty one, is therefore flagged here too.
        If cpuWmi.Manufacturer.IndexOf("Intel", StringComparison.OrdinalIgnoreCase) >= 0 Then
            goodManufacturer = pnpIds.Any(Function(s) s IsNot Nothing AndAlso
                              s.IndexOf("GenuineIntel", StringComparison.OrdinalIgnoreCase) >= 0)
        ElseIf cpuWmi.Manufacturer.IndexOf("AMD", StringComparison.OrdinalIgnoreCase) >= 0 Then
            goodManufacturer = pnpIds.Any(Function(s) s IsNot Nothing AndAlso
                              s.IndexOf("AuthenticAMD", StringComparison.OrdinalIgnoreCase) >= 0)
        End If

        If goodManufacturer = False Then
            sospechoso = True
            motivos.Add("PNPDeviceID no coincide con el fabricante reportado por WMI.")
        End If

        ' Caso 2B: WMI dice x64 (M1015)
        If kernelCpu.Arch = "x86" AndAlso
       cpuWmi.Name.IndexOf("64", StringComparison.OrdinalIgnoreCase) >= 0 Then
            ' The name test is a plain case-insensitive substring search, so any "64" anywhere in
            ' the WMI name counts when the native architecture is x86.
            sospechoso = True
            motivos.Add("El SO reporta x86 pero el nombre WMI sugiere 64-bit.")
        End If

        ' Caso 3: Nombres no son iguales
        If Not String.IsNullOrEmpty(reg_name) AndAlso Not String.IsNullOrEmpty(cpuWmi.Name) Then
            ' Only the first 15 characters are compared, lowercased, and Math.Min keeps shorter
            ' names in range. "Intel(R) Core(TM) i7-…" becomes "intel(r) core(t" from either
            ' source, so only differences near the start of the name are caught.
            If reg_name.Length > 0 AndAlso cpuWmi.Name.Length > 0 AndAlso
               reg_name.Substring(0, Math.Min(15, reg_name.Length)).ToLowerInvariant() <>
               cpuWmi.Name.Substring(0, Math.Min(15, cpuWmi.Name.Length)).ToLowerInvariant() Then
                sospechoso = True
                motivos.Add("Nombre en Registro difiere notablemente del nombre WMI.")
            End If
        End If

        ' Caso 4: Nombre de CPU y modelo de fábrica en WMI y PnP-ID difiere
        Dim sku_desde_wmi As String = IntelSkuFromBrand(cpuWmi.Name)
        Dim sku_desde_pnp As String = ""

        If pnpIds IsNot Nothing AndAlso pnpIds.Count > 0 Then
            ' All IDs are joined with "|" so one regex pass searches them all; the first match
            ' anywhere in the joined text is used.
            sku_desde_pnp = IntelSkuFromPnp(String.Join("|", pnpIds))
        End If

        ' Caso M1015: modelo de Nombre Wmi y de pnp (Las 2 cosas deben coincidir)
        If sku_desde_wmi <> "" AndAlso sku_desde_pnp <> "" AndAlso
           Not sku_desde_wmi.Equals(sku_desde_pnp, StringComparison.OrdinalIgnoreCase) Then
            ' This check runs only when both SKUs were extracted, for example "I7-2670QM" from WMI
            ' against a different model from PnP.
            sospechoso = True
            motivos.Add("WMI (" & sku_desde_wmi & ") ≠ PNP/ACPI (" & sku_desde_pnp & "). Posible falsificación del nombre.")
        End If

        ' Only the first PnP ID is shown. The verdict reads "Genuino" only when none of the checks
        ' above added a reason.
        lblResultado.Text = "WMI: " & cpuWmi.Name & " | " & cpuWmi.Manufacturer & " | PID=" & cpuWmi.ProcessorId & vbCrLf &
                            "PNP: " & (If(pnpIds.Count > 0, pnpIds(0), "(sin PNP)")) & vbCrLf &
                            "Kernel: Arch=" & kernelCpu.Arch & " | Logical=" & kernelCpu.LogicalCount & vbCrLf &
                            "Regedit: " & reg_name & vbCrLf &
                            If(sospechoso, "⚠️ SOSPECHOSO: " & String.Join(" | ", motivos), "✅ Genuino") & vbCrLf &
                            "SKU WMI=" & sku_desde_wmi & " | SKU PNP/ACPI=" & sku_desde_pnp

    End Sub
    ''' <summary>
    ''' End stops the whole process, so closing this form also ends any hidden forms.
    ''' </summary>
    Private Sub Verificando_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        End
    End Sub
    Private Sub MenuToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MenuToolStripMenuItem.Click
        ' Hiding rather than closing keeps FormClosed from firing, so the application keeps
        ' running while Form1 is shown.
        Me.Hide()
        Form1.Show()
    End Sub
End Class
