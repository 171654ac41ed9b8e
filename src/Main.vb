''' <summary>
''' Lists the subkeys of HKLM\Security\Shell\StartInfo\Start as start-menu entries in a list box and
''' lets the user move the selected entry up or down. GetReg reads each subkey's Rank, Favorite and
''' FavoriteOrder values into a sorted DataView, and BindList binds it to ListBox1. The up and down
''' handlers rewrite the two neighbouring keys' values so that they trade places under that sort,
''' then rebind and reselect the moved entry. The list order on screen therefore always comes from
''' the registry, never from the list box itself. Menu items open About, close the form, or reboot
''' the device through KernelIoControl after a confirmation.
''' </summary>
Public Class Main

    ' 引用 KernelIoControl
    Public Declare Function KernelIoControl Lib "CoreDll.dll" (ByVal dwIoControlCode As Integer, _
    ByVal lpInBuf As IntPtr, ByVal nInBufSize As Integer, ByVal lpOutBuf As IntPtr, _
    ByVal nOutBufSize As Integer, ByRef lpBytesReturned As Integer) As Integer

    ' 构造函数
    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

    End Sub

#Region " FORM 事件 "
    ' 主窗体加载事件
    Private Sub Main_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' If GetReg finds no entries, or the key is missing and it returns Nothing, Items.Count is
        ' 0 and the form shows an error and closes.
        BindList()
        If Me.ListBox1.Items.Count > 0 Then
            ' Selecting the first entry raises SelectedIndexChanged, which fills the two labels.
            Me.ListBox1.SelectedIndex = 0
        Else
            Dim ret As MsgBoxResult
            ret = MsgBox("请在 Windows Mobile 6.5 系统上使用！", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "错误")
            ' The box offers only OK, so closing follows whenever it is dismissed with OK.
            If ret = MsgBoxResult.Ok Then
                Close()
            End If
        End If
    End Sub

    ' 菜单-菜单 事件
    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click

    End Sub

    ' 菜单-关于 事件
    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        ' Each click opens a new, non-modal About form.
        Dim frmAbout As New About
        frmAbout.Show()
    End Sub

    ' 菜单-退出 事件
    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        Me.Close()
    End Sub

    ' 菜单-重启 事件
    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        ResetDevice()   ' 重启设备
    End Sub

    ' 上移按钮单击事件
    Private Sub btUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btUp.Click
        ' The top entry has no predecessor, so index 0 does nothing.
        If Me.ListBox1.SelectedIndex > 0 Then
            Dim drv1 As DataRowView = DirectCast(Me.ListBox1.SelectedItem, DataRowView)
            Dim drv2 As DataRowView = DirectCast(Me.ListBox1.Items(Me.ListBox1.SelectedIndex - 1), DataRowView)

            Dim regKey1 As Microsoft.Win32.RegistryKey
            Dim regKey2 As Microsoft.Win32.RegistryKey
            ' Keys are opened writable because Rank, Favorite and FavoriteOrder are rewritten; the
            ' list's Name column holds the subkey name.
            regKey1 = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Security\Shell\StartInfo\Start\" & drv1.Item("Name"), True)
            regKey2 = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Security\Shell\StartInfo\Start\" & drv2.Item("Name"), True)

            ' 排序值交换
            Dim rank1, rank2 As Long
            rank1 = CLng(regKey1.GetValue("Rank"))
            rank2 = CLng(regKey2.GetValue("Rank"))

            ' Swapping equal ranks would change nothing, so the neighbour's rank is bumped first:
            ' with 5 and 5, the selected key gets 6 and the neighbour 5, and Rank DESC then puts
            ' the selected entry above.
            If rank1 = rank2 Then
                rank2 += 1
            End If

            regKey1.SetValue("Rank", rank2, Microsoft.Win32.RegistryValueKind.DWord)
            regKey2.SetValue("Rank", rank1, Microsoft.Win32.RegistryValueKind.DWord)

            ' 收藏顺序交换
            Dim Favorite1, Favorite2 As Boolean
            ' Implicit conversion turns a missing Favorite value into False.
            Favorite1 = regKey1.GetValue("Favorite")
            Favorite2 = regKey2.GetValue("Favorite")

            Dim FavoriteOrder1() As Byte
            Dim FavoriteOrder2() As Byte

            FavoriteOrder1 = regKey1.GetValue("FavoriteOrder")
            FavoriteOrder2 = regKey2.GetValue("FavoriteOrder")

            ' When exactly one is a favourite, the flags swap, the selected key takes the
            ' neighbour's FavoriteOrder and the neighbour loses its own. For example, if the
            ' selected key is not a favourite and the neighbour is a favourite with order X, the
            ' selected key becomes a favourite with X.
            If Favorite1 <> Favorite2 Then
                regKey1.SetValue("Favorite", Favorite2, Microsoft.Win32.RegistryValueKind.DWord)
                regKey2.SetValue("Favorite", Favorite1, Microsoft.Win32.RegistryValueKind.DWord)
                ' 如果要收藏的小于不收藏的，排序则调换，需要把最小值设置给要调换的项目
                regKey1.SetValue("FavoriteOrder", FavoriteOrder2, Microsoft.Win32.RegistryValueKind.Binary)
                regKey2.DeleteValue("FavoriteOrder")
            End If

            ' 仅当要收藏的大于不收藏的，才调整收藏顺序
            If Favorite1 Then   ' 要收藏的
                If Favorite2 Then ' 不收藏的
                    regKey1.SetValue("FavoriteOrder", FavoriteOrder2, Microsoft.Win32.RegistryValueKind.Binary)
                    regKey2.SetValue("FavoriteOrder", FavoriteOrder1, Microsoft.Win32.RegistryValueKind.Binary)
                End If
            End If
            ' Both keys are closed before BindList, which reopens every key to rebuild the list.
            regKey1.Close()
            regKey2.Close()

            ' The index is saved before rebinding replaces the list contents, then used to
            ' reselect the moved entry one row higher.
            Dim index As Integer = Me.ListBox1.SelectedIndex
            ' 重新绑定排序 listbox
            BindList()
            ' 重新选择提升下移项目
            Me.ListBox1.SelectedIndex = index - 1
        End If
    End Sub

    ' 下移按钮单击事件
    Private Sub btDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDown.Click
        ' A selection is needed, and the last entry has no successor to swap with.
        If Me.ListBox1.SelectedIndex > -1 AndAlso Me.ListBox1.SelectedIndex < Me.ListBox1.Items.Count - 1 Then
            Dim drv1 As DataRowView = DirectCast(Me.ListBox1.SelectedItem, DataRowView)
            Dim drv2 As DataRowView = DirectCast(Me.ListBox1.Items(Me.ListBox1.SelectedIndex + 1), DataRowView)

            Dim regKey1 As Microsoft.Win32.RegistryKey
            Dim regKey2 As Microsoft.Win32.RegistryKey
            regKey1 = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Security\Shell\StartInfo\Start\" & drv1.Item("Name"), True)
            regKey2 = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Security\Shell\StartInfo\Start\" & drv2.Item("Name"), True)

            ' 排序值交换
            Dim rank1, rank2 As Long
            rank1 = CLng(regKey1.GetValue("Rank"))
            rank2 = CLng(regKey2.GetValue("Rank"))

            If rank1 = rank2 Then
                ' This mirrors the move up: with equal ranks 5 and 5, the selected key gets 4 and
                ' the neighbour 5, so the selected entry sorts below.
                rank2 -= 1
            End If

            regKey1.SetValue("Rank", rank2, Microsoft.Win32.RegistryValueKind.DWord)
            regKey2.SetValue("Rank", rank1, Microsoft.Win32.RegistryValueKind.DWord)

            ' 收藏顺序交换
            Dim Favorite1, Favorite2 As Boolean
            Favorite1 = regKey1.GetValue("Favorite")
            Favorite2 = regKey2.GetValue("Favorite")

            Dim FavoriteOrder1() As Byte
            Dim FavoriteOrder2() As Byte

            FavoriteOrder1 = regKey1.GetValue("FavoriteOrder")
            FavoriteOrder2 = regKey2.GetValue("FavoriteOrder")

            ' This is the counterpart of the move up: the neighbour takes the selected key's
            ' FavoriteOrder, and the selected key's order is deleted.
            If Not Favorite1 = Favorite2 Then
                regKey1.SetValue("Favorite", Favorite2, Microsoft.Win32.RegistryValueKind.DWord)
                regKey2.SetValue("Favorite", Favorite1, Microsoft.Win32.RegistryValueKind.DWord)
                ' 与上移对应
                regKey2.SetValue("FavoriteOrder", FavoriteOrder1, Microsoft.Win32.RegistryValueKind.Binary)
                regKey1.DeleteValue("FavoriteOrder")
            End If

            ' 仅当要收藏的大于不收藏的，才调整收藏顺序
            If Favorite1 Then   ' 要收藏的
                If Favorite2 Then ' 不收藏的
                    regKey1.SetValue("FavoriteOrder", FavoriteOrder2, Microsoft.Win32.RegistryValueKind.Binary)
                    regKey2.SetValue("FavoriteOrder", FavoriteOrder1, Microsoft.Win32.RegistryValueKind.Binary)
                End If
            End If
            regKey1.Close()
            regKey2.Close()
            ' After rebinding, the moved entry sits one row lower, at index + 1.
            Dim index As Integer = Me.ListBox1.SelectedIndex
            ' 重新绑定排序 listbox
            BindList()
            ' 重新选择提升下移项目
            Me.ListBox1.SelectedIndex = index + 1
        End If
    End Sub

    ' 菜单 listbox 选择项目更改事件
    ' 更新排序值，方便调试
    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        ' The index is -1 when nothing is selected, for example while the list is empty, and the
        ' labels are then cleared.
        If Not Me.ListBox1.SelectedIndex < 0 Then
            Me.Label1.Text = DirectCast(Me.ListBox1.SelectedItem, DataRowView).Item("Name")
            Me.Label2.Text = DirectCast(Me.ListBox1.SelectedItem, DataRowView).Item("Rank")
        Else
            Me.Label1.Text = ""
            Me.Label2.Text = ""
        End If
    End Sub
#End Region

#Region " 子程序 函数 "
    ' 重新获取注册表设置，重新列出菜单项目
    Public Sub BindList()
        ' Each rebind builds a fresh DataView from the registry, so the list shows the current
        ' sort order.
        Me.ListBox1.DataSource = GetReg()
        Me.ListBox1.DisplayMember = "Name"
        Me.ListBox1.ValueMember = "Rank"
    End Sub

    ' 获取注册表设置，列出菜单项目
    Public Function GetReg() As System.Data.DataView
        ' 查找项目位置 HKEY_LOCAL_MACHINE/Security/Shell/StartInfo/Start
        Dim regkey As Microsoft.Win32.RegistryKey
        ' The key is opened read-only; GetReg only reads values here.
        regkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Security\Shell\StartInfo\Start")
        ' If the key is missing, the function returns Nothing, and BindList then binds an empty
        ' list.
        If regkey Is Nothing Then Exit Function

        Dim dt As New System.Data.DataTable("Menu")
        ' listbox 绑定数据表结构
        dt.Columns.Add("Name", Type.GetType("System.String")) ' 菜单项目名称
        dt.Columns.Add("Rank", Type.GetType("System.Int64"))
        dt.Columns.Add("Favorite", Type.GetType("System.Boolean"))
        ' The column is typed Object because FavoriteOrder is stored as a byte array.
        dt.Columns.Add("FavoriteOrder", Type.GetType("System.Object"))  ' byte() 类型

        ' 遍历列出的项目和项目注册表键值
        Dim keyName, fileName As String
        ' 排序变量
        Dim Rank As Long
        ' 将收藏变量，文件是否存在变量加入数据表
        Dim Favorite As Boolean
        ' 收藏排序值
        Dim FavoriteOrder() As Byte
        ' 项目注册表
        Dim myKey As Microsoft.Win32.RegistryKey
        ' 数据表行，添加项目值
        Dim dr As System.Data.DataRow

        ' Each subkey becomes one row unless the shortcut check below skips it.
        For Each keyName In regkey.GetSubKeyNames

            ' 检查项目是否快捷方式，检查项目的文件是否存在，不存在不加入数据表
            fileName = System.Environment.GetFolderPath(Environment.SpecialFolder.StartMenu) & "\程序\" & keyName
            ' Only names ending in .lnk are checked against the Start Menu "程序" folder, and a
            ' shortcut whose file is absent is left out. Names without .lnk are always kept.
            If keyName.EndsWith(".lnk") AndAlso Not System.IO.File.Exists(fileName) Then
                Continue For
            End If

            ' 检查项目排序值，不存在一般是删除但项目没有重启
            ' 或者更新放到 Rank 为 "" 最后，不加入菜单排序
            myKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Security\Shell\StartInfo\Start\" & keyName)

            ' A missing Rank comes back as Nothing, which becomes 0 when assigned to a Long, and a
            ' missing Favorite becomes False.
            Rank = myKey.GetValue("Rank")
            Favorite = CBool(myKey.GetValue("Favorite"))

            ' 检查是否收藏
            FavoriteOrder = CType(myKey.GetValue("FavoriteOrder"), Byte())
            myKey.Close()

            ' 加入到 dataview，列出项目
            dr = dt.NewRow
            dr("Name") = keyName
            dr("Rank") = Rank
            dr("Favorite") = Favorite
            dr("FavoriteOrder") = FavoriteOrder
            dt.Rows.Add(dr)
        Next
        regkey.Close()

        ' 创建 dataview 排序
        Dim dtv As New DataView
        dtv.Table = dt
        ' Favourites come first, then the higher FavoriteOrder, then the higher Rank, with ties
        ' broken by name. This is why moving an entry up raises its rank.
        dtv.Sort = "Favorite DESC, FavoriteOrder DESC, Rank DESC, Name ASC"
        Return dtv
    End Function

#Region " 重新启动菜单上的重启 "
    ' CTL CODE 计算
    ' #define CTL_CODE( DeviceType, Function, Method, Access ) (
    '   ((DeviceType) << 16) | ((Access) << 14) | ((Function) << 2) | (Method) )
    ' 257 FILE_DEVICE_HAL
    Private Const FILE_DEVICE_HAL As Integer = &H101
    ' 0 METHOD_BUFFERED
    Private Const METHOD_BUFFERED As Integer = 0
    ' 0 FILE_ANY_ACCESS
    Private Const FILE_ANY_ACCESS As Integer = 0
    ' function to convert control code components into control code
    Private Function CTL_CODE(ByVal DeviceType As Integer, ByVal [Func] As Integer, ByVal Method As Integer, ByVal Access As Integer) As Integer
        ' For the reboot code, &H101 << 16 gives &H1010000 and 15 << 2 gives &H3C, so the result
        ' is &H101003C.
        Return DeviceType << 16 Or Access << 14 Or [Func] << 2 Or Method
    End Function

    ''' <summary>
    ''' The control code is passed with no input or output buffers. The call's result is returned,
    ''' but ResetDevice does not use it.
    ''' </summary>
    Private Function ResetPocketPC() As Integer
        Const IOCTL_HAL_REBOOT As Integer = 15
        Dim dwBytesReturned As Integer = 0
        Dim KernelIoCtl As Integer = CTL_CODE(FILE_DEVICE_HAL, IOCTL_HAL_REBOOT, METHOD_BUFFERED, FILE_ANY_ACCESS)
        Return KernelIoControl(KernelIoCtl, IntPtr.Zero, 0, IntPtr.Zero, 0, dwBytesReturned)
    End Function

    Private Sub ResetDevice()
        ' DefaultButton2 makes No the default button, and the device reboots only on Yes.
        If MsgBox("你确定要重启动吗？", MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.YesNo, "重启设备") = MsgBoxResult.Yes Then
            ResetPocketPC()
        End If
    End Sub

#End Region

#End Region

End Class
