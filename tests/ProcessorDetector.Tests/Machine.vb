Imports Microsoft.Win32

' The forms read process-wide state (environment, registry): no two tests run at once.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The machine that the tests show the forms: a WMI repository and a registry store of the tests'
''' own, never the samples in stubs/. Mono reads MONO_REGISTRY_PATH once, at the first registry
''' access, so it is set here before any.
''' </summary>
Module Machine
    Public Const CpuName As String = "Intel(R) Core(TM) i7-2670QM CPU @ 2.20GHz"
    Public Const CpuKey As String = "HARDWARE\DESCRIPTION\System\CentralProcessor"

    Public Const Genuine As String = "
[Win32_ComputerSystem]
UserName=EQUIPO\ana
Model=Portatil 15
[Win32_OperatingSystem]
Caption=Microsoft Windows 10 Pro
OSArchitecture=64 bits
[Win32_BIOS]
SerialNumber=SN-4711
[Win32_PhysicalMemory]
Capacity=8589934592
[Win32_PhysicalMemory]
Capacity=4294967296
[Win32_PhysicalMemoryArray]
MemoryDevices=4
[Win32_Processor]
Name=" & CpuName & "
Manufacturer=GenuineIntel
ProcessorId=BFEBFBFF000206A7
[Win32_PnPEntity]
PNPClass=USB
PNPDeviceID=USB\ROOT_HUB20\4&1
[Win32_PnPEntity]
PNPClass=Processor
PNPDeviceID=ACPI\GENUINEINTEL_-_INTEL64_FAMILY_6_MODEL_42_-_INTEL(R)_CORE(TM)_I7-2670QM_CPU_@_2.20GHZ\_0
"

    Private ReadOnly Store As String = Path.Combine(Path.GetTempPath(), "processordetector-tests-" & Guid.NewGuid().ToString("N"))

    Sub New()
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Store)
    End Sub

    Public Sub UseWmi(repository As String)
        Directory.CreateDirectory(Store)
        File.WriteAllText(Path.Combine(Store, "wmi.txt"), repository)
        Environment.SetEnvironmentVariable("WMI_REPOSITORY", Path.Combine(Store, "wmi.txt"))
    End Sub

    ''' <summary>One CentralProcessor key per name given, numbered from 0.</summary>
    Public Sub UseCores(ParamArray names As String())
        Registry.LocalMachine.DeleteSubKeyTree(CpuKey, False)
        For i As Integer = 0 To names.Length - 1
            Using k As RegistryKey = Registry.LocalMachine.CreateSubKey(CpuKey & "\" & i)
                k.SetValue("ProcessorNameString", names(i))
                k.SetValue("VendorIdentifier", "GenuineIntel")
                k.SetValue("Identifier", "Intel64 Family 6 Model 42 Stepping 7")
                k.SetValue("~MHz", 2195, RegistryValueKind.DWord)
            End Using
        Next
    End Sub

    Public Function Grid(form As Form) As DataGridView
        Return CType(form.Controls("DataGridView1"), DataGridView)
    End Function

    Public Function MenuItem(form As Form, ParamArray path As String()) As ToolStripMenuItem
        Dim items As ToolStripItemCollection = CType(form.Controls("MenuStrip1"), MenuStrip).Items
        Dim item As ToolStripMenuItem = Nothing
        For Each name As String In path
            item = CType(items(name), ToolStripMenuItem)
            items = item.DropDownItems
        Next
        Return item
    End Function
End Module
