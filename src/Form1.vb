' Lists the subkeys of HKLM Security\Shell\StartInfo\Start in an order set by each key's Rank
' value, highest first, and lets the user move an entry up or down. Load calls BindList, which
' binds the DataView built by GetReg. The move handlers swap Rank values between the selected key
' and its neighbour in the registry, rebind, and reselect the moved entry. The list order comes
' only from the Rank sort, so swapping ranks is what reorders it. A menu item asks for
' confirmation and then sends a HAL control code through KernelIoControl.
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Public Class Form1
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '绑定列表
        Call BindList()
    End Sub

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click

    End Sub

    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        '关于按钮
        Dim frm As About = New About
        ' Show is non-modal, so each click opens another About window.
        frm.Show()
    End Sub

    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        '退出按钮
        Me.Close()
    End Sub

    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        '重启按钮
        Call ResetDevice()
    End Sub

    ''' <summary>
    ''' The list is sorted by Rank descending, so the entry above has an equal or higher rank. If
    ''' the ranks are equal, a plain swap would change nothing, so the selected rank is lowered
    ''' first. For example, with both at 5 the selected key gets 5 and the one above gets 4.
    ''' </summary>
    Private Sub btUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btUp.Click
        ' Index 0 has nothing above it, and -1 means no selection.
        If ListBox1.SelectedIndex > 0 Then
            Dim dv As DataRowView = CType(ListBox1.SelectedItem, DataRowView)
            Dim index As Integer = ListBox1.SelectedIndex
            Dim dv2 As DataRowView = CType(ListBox1.Items(ListBox1.SelectedIndex - 1), DataRowView)
            ' Both keys are opened writable because their Rank values are rewritten below.
            Dim rk As RegistryKey = Registry.LocalMachine.OpenSubKey("Security\Shell\StartInfo\Start\" & dv.Item("Name"), True)
            Dim rk2 As RegistryKey = Registry.LocalMachine.OpenSubKey("Security\Shell\StartInfo\Start\" & dv2.Item("Name"), True)
            Dim rank As Long = rk.GetValue("Rank")
            Dim rank2 As Long = rk2.GetValue("Rank")
            If rank = rank2 Then
                rank = rank - 1
            End If
            rk.SetValue("Rank", rank2, RegistryValueKind.DWord)
            rk2.SetValue("Rank", rank, RegistryValueKind.DWord)
            rk.Close()
            rk2.Close()
            ' Rebinding replaces the data source and resets the selection, so the moved entry is
            ' reselected at its new position.
            Call BindList()
            ListBox1.SelectedIndex = index - 1
        End If
    End Sub

    ''' <summary>
    ''' This mirrors btUp. On equal ranks the selected rank is raised, so with both at 5 the key
    ''' below gets 6 and the selected key gets 5.
    ''' </summary>
    Private Sub btDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDown.Click
        ' The last item has no neighbour below it.
        If ListBox1.SelectedIndex >= 0 AndAlso ListBox1.SelectedIndex < ListBox1.Items.Count - 1 Then
            Dim dv As DataRowView = CType(ListBox1.SelectedItem, DataRowView)
            Dim index As Integer = ListBox1.SelectedIndex
            Dim dv2 As DataRowView = CType(ListBox1.Items(ListBox1.SelectedIndex + 1), DataRowView)
            Dim rk As RegistryKey = Registry.LocalMachine.OpenSubKey("Security\Shell\StartInfo\Start\" & dv.Item("Name"), True)
            Dim rk2 As RegistryKey = Registry.LocalMachine.OpenSubKey("Security\Shell\StartInfo\Start\" & dv2.Item("Name"), True)
            Dim rank As Long = rk.GetValue("Rank")
            Dim rank2 As Long = rk2.GetValue("Rank")
            If rank = rank2 Then
                rank = rank + 1
            End If
            rk.SetValue("Rank", rank2, RegistryValueKind.DWord)
            rk2.SetValue("Rank", rank, RegistryValueKind.DWord)
            rk.Close()
            rk2.Close()
            Call BindList()
            ListBox1.SelectedIndex = index + 1
        End If
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        If ListBox1.SelectedIndex >= 0 Then
            Label1.Text = CType(ListBox1.SelectedItem, DataRowView).Item("Name")
            ' SelectedValue is the Rank, because BindList sets ValueMember to Rank.
            Label2.Text = ListBox1.SelectedValue
        Else
            Label1.Text = ""
            Label2.Text = ""
        End If
    End Sub

#Region "绑定与取值"

    Public Sub BindList()
        ListBox1.DataSource = GetReg()
        ListBox1.DisplayMember = "Name"
        ListBox1.ValueMember = "Rank"
    End Sub

    ''' <summary>
    ''' Reads every subkey's Rank into a table. The keys are opened read-only here because GetReg
    ''' only reads them.
    ''' </summary>
    Public Function GetReg() As DataView
        Dim rk As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Security\Shell\StartInfo\Start")
        Dim dt As New DataTable("Menu")
        dt.Columns.Add("Name", Type.GetType("System.String"))
        dt.Columns.Add("Rank", Type.GetType("System.Int64"))
        For Each keyname As String In rk.GetSubKeyNames
            Dim rk2 As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Security\Shell\StartInfo\Start\" & keyname)
            Dim rank As Long = rk2.GetValue("Rank")
            rk2.Close()
            Dim dr As DataRow = dt.NewRow
            dr("Name") = keyname
            dr("Rank") = rank
            dt.Rows.Add(dr)
        Next
        rk.Close()
        Dim dv As New DataView
        dv.Table = dt
        ' The move buttons rely on this descending order for their up and down meaning.
        dv.Sort = "Rank DESC"
        Return dv
    End Function

#End Region

#Region "重置设备的实现"
    Public Declare Function KernelIoControl Lib "CoreDll.dll" (ByVal dwIoControlCode As Integer, _
    ByVal lpInBuf As IntPtr, ByVal nInBufSize As Integer, _
    ByVal lpOutBuf As IntPtr, ByVal nOutBufSize As Integer, _
    ByRef lpBytesReturned As Integer) As Integer

    Private Const FILE_DEVICE_HAL As Integer = &H101
    Private Const METHOD_BUFFERED As Integer = 0
    Private Const FILE_ANY_ACCESS As Integer = 0

    ''' <summary>
    ''' Packs the fields into one code: device type from bit 16, access at bit 14, function from bit
    ''' 2 and method in the lowest bits. With &amp;H101 and function 15 this gives &amp;H101003C.
    ''' </summary>
    Private Function CTL_CODE(ByVal DeviceType As Integer, _
    ByVal Func As Integer, ByVal Method As Integer, _
    ByVal Access As Integer) As Integer

        Return ((DeviceType << 16) Or (Access << 14) Or _
    (Func << 2) Or Method)
    End Function

    Private Function ResetPocketPC() As Integer
        Dim dwByteRet As Integer = 0
        Dim Code As Integer = _
        CTL_CODE(FILE_DEVICE_HAL, 15, METHOD_BUFFERED, _
    FILE_ANY_ACCESS)
        ' No input or output buffers are passed. The result is returned, but ResetDevice ignores
        ' it.
        Return KernelIoControl(Code, IntPtr.Zero, 0, IntPtr.Zero, 0, dwByteRet)
    End Function
#End Region

#Region "重启设备"
    Private Sub ResetDevice()
        Dim msg As String
        Dim style As MsgBoxStyle
        Dim ans As MsgBoxResult
        msg = "你确定要重启动吗？"
        ' DefaultButton2 makes No the default answer, so the action needs an explicit Yes.
        style = MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or _
        MsgBoxStyle.DefaultButton2
        Dim title As String = "重启设备"
        ' Display message.
        ans = MsgBox(msg, style, title)
        If ans = MsgBoxResult.Yes Then
            ResetPocketPC()
        End If
    End Sub
#End Region


End Class
