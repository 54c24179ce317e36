' Collects user, operating system, serial number, model, memory and processor details through WMI
' when the form loads, and shows them as property/value rows in a grid. ExecuteWQLQuery flattens
' every property of every matching instance into "Name->Value" text, and the load handler strips
' the known prefix and trims it to get the value. Memory counts and capacity are read directly
' with searchers instead. Closing this form ends the whole application.
Imports System.Management

Public Class Form1

    ''' <summary>
    ''' Returns each property as "Name-&gt;Value" on its own line, each preceded by a newline, so
    ''' callers strip the prefix and Trim. Returns an empty string when no instance matches, and the
    ''' "Error: " text instead of throwing.
    ''' </summary>
    Public Function ExecuteWQLQuery(ByVal strWQL As String) As String
        Dim result As String = ""

        Try
            Dim oSelectQuery As New SelectQuery(strWQL)
            ' Using disposes both the searcher and the result collection even when enumeration
            ' throws.
            Using oSearcher As New ManagementObjectSearcher(oSelectQuery), oResults As ManagementObjectCollection = oSearcher.Get
                For Each oReturn As Object In oResults
                    For Each oProperty As PropertyData In oReturn.Properties
                        ' Convert.ToString turns a Nothing value into an empty string, so a null
                        ' property still appears as "Name->".
                        result &= vbNewLine & oProperty.Name & "->" & Convert.ToString(oProperty.Value)
                    Next
                Next
            End Using

        Catch ex As Exception
            ' Any WMI failure replaces the partial text, so callers end up showing the error
            ' message as the value.
            result = "Error: " & ex.Message
        End Try

        Return result

    End Function


    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Dim info, arq, serie, procesador, usuario, modelo As String
            Dim modulos As Integer
            Dim canram As Double
            Dim capacidad As Long

            usuario = ExecuteWQLQuery("select username from Win32_ComputerSystem")
            ' If several instances match, the text keeps all their lines joined by newlines; Trim
            ' only removes the outer ones.
            usuario = usuario.Replace("UserName->", "")
            usuario = usuario.Trim

            info = ExecuteWQLQuery("select caption from Win32_OperatingSystem")
            arq = ExecuteWQLQuery("select OSArchitecture from Win32_OperatingSystem")
            ' Only the prefix is replaced, so "Caption->Microsoft Windows 10 Pro" becomes "S.O:
            ' Windows 10 Pro".
            info = info.Replace("Caption->Microsoft", "S.O:")
            arq = arq.Replace("OSArchitecture->", "")
            info = info.Trim
            arq = arq.Trim

            serie = ExecuteWQLQuery("select SerialNumber from Win32_BIOS")
            serie = serie.Replace("SerialNumber->", "")
            serie = serie.Trim

            modelo = ExecuteWQLQuery("select Model from Win32_ComputerSystem")
            modelo = modelo.Replace("Model->", "")
            modelo = modelo.Trim

            Using searcher As New ManagementObjectSearcher("SELECT Capacity FROM Win32_PhysicalMemory")
                ' Win32_PhysicalMemory returns one instance per installed module, so the count is
                ' the number of filled slots.
                modulos = searcher.Get.Count
            End Using

            Dim slots As Integer = 0

            ' Totals are summed across memory arrays; null MemoryDevices values are skipped,
            ' leaving slots at 0 when none are reported.
            Using searcher As New ManagementObjectSearcher("SELECT MemoryDevices FROM Win32_PhysicalMemoryArray")
                For Each obj As ManagementObject In searcher.Get()
                    If obj("MemoryDevices") IsNot Nothing Then
                        slots += Convert.ToInt32(obj("MemoryDevices"))
                    End If
                Next
            End Using
            capacidad = 0

            Using searcher As New ManagementObjectSearcher("Select Capacity from Win32_PhysicalMemory")
                For Each obj As ManagementObject In searcher.Get()
                    ' CLng throws on a null Capacity, and the outer Catch then stops the grid from
                    ' being filled.
                    capacidad += CLng(obj("Capacity"))
                Next
            End Using

            ' For example, two 8589934592-byte modules give 17179869184 / 1073741824 = 16.
            canram = Math.Round(capacidad / (1024 * 1024 * 1024), 2)

            procesador = ExecuteWQLQuery("SELECT Name FROM Win32_Processor")
            procesador = procesador.Replace("Name->", "")
            procesador = procesador.Trim

            DataGridView1.Columns.Clear()
            DataGridView1.Columns.Add("Propiedad", "Propiedad")
            DataGridView1.Columns.Add("Valor", "Valor")
            DataGridView1.Rows.Clear()

            DataGridView1.Rows.Add("Usuario", usuario)
            DataGridView1.Rows.Add("Sistema Operativo", info & " " & arq)
            DataGridView1.Rows.Add("N° Serie", serie)
            DataGridView1.Rows.Add("Modelo", modelo)
            ' Shows "2 / 4" when the slot total is known, and only "2" otherwise.
            If slots > 0 Then
                DataGridView1.Rows.Add("Slots RAM", modulos & " / " & slots)
            Else
                DataGridView1.Rows.Add("Slots RAM", modulos)
            End If

            DataGridView1.Rows.Add("RAM", canram & " GB")
            DataGridView1.Rows.Add("Procesador", procesador)
        Catch ex As Exception
            ' Exceptions raised before the grid is rebuilt leave the grid as it was.
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub VerificarProcesadorToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles VerificarProcesadorToolStripMenuItem.Click
        Verificando.Show()
        ' The form is hidden rather than closed, because closing it ends the application.
        Me.Hide()
    End Sub

    ''' <summary>
    ''' End terminates the process, so hidden forms cannot keep the application running.
    ''' </summary>
    Private Sub Form1_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        End
    End Sub

    Private Sub InformacionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles InformacionToolStripMenuItem.Click
        MessageBox.Show("Creado y desarrollado por Dr. Ejemplo y Muestra" & Environment.NewLine & "Derechos de autor y Copyright © 2025", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
    End Sub
End Class
