Namespace My.Resources
    ' The strings of Resources.resx, and the icons embedded beside it.
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("SemiFull_DATA_Editer_MONKEY125_JB02_PRO.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Private Function Text(ByVal name As String) As String
            Return ResourceManager.GetString(name)
        End Function

        Private Function LoadIcon(ByVal name As String) As Global.System.Drawing.Icon
            Using s As Global.System.IO.Stream = GetType(Resources).Assembly.GetManifestResourceStream(name & ".ico")
                Return New Global.System.Drawing.Icon(s)
            End Using
        End Function

        Friend ReadOnly Property comm_err() As String
            Get
                Return Text("comm_err")
            End Get
        End Property

        Friend ReadOnly Property comm_err_timeout() As String
            Get
                Return Text("comm_err_timeout")
            End Get
        End Property

        Friend ReadOnly Property comm_failure() As String
            Get
                Return Text("comm_failure")
            End Get
        End Property

        Friend ReadOnly Property comm_failure_char() As String
            Get
                Return Text("comm_failure_char")
            End Get
        End Property

        Friend ReadOnly Property comm_failure_checksum() As String
            Get
                Return Text("comm_failure_checksum")
            End Get
        End Property

        Friend ReadOnly Property comm_failure_format() As String
            Get
                Return Text("comm_failure_format")
            End Get
        End Property

        Friend ReadOnly Property comm_failure_length() As String
            Get
                Return Text("comm_failure_length")
            End Get
        End Property

        Friend ReadOnly Property comm_failure_num() As String
            Get
                Return Text("comm_failure_num")
            End Get
        End Property

        Friend ReadOnly Property comm_failure_send() As String
            Get
                Return Text("comm_failure_send")
            End Get
        End Property

        Friend ReadOnly Property comm_socket_used() As String
            Get
                Return Text("comm_socket_used")
            End Get
        End Property

        Friend ReadOnly Property comm_port_failure() As String
            Get
                Return Text("comm_port_failure")
            End Get
        End Property

        Friend ReadOnly Property data_verify_complete() As String
            Get
                Return Text("data_verify_complete")
            End Get
        End Property

        Friend ReadOnly Property data_verify_error() As String
            Get
                Return Text("data_verify_error")
            End Get
        End Property

        Friend ReadOnly Property data_verify_warn() As String
            Get
                Return Text("data_verify_warn")
            End Get
        End Property

        Friend ReadOnly Property data_write_complete() As String
            Get
                Return Text("data_write_complete")
            End Get
        End Property

        Friend ReadOnly Property information_powerdown() As String
            Get
                Return Text("information_powerdown")
            End Get
        End Property

        Friend ReadOnly Property menu_completion() As String
            Get
                Return Text("menu_completion")
            End Get
        End Property

        Friend ReadOnly Property menu_completion_corner() As String
            Get
                Return Text("menu_completion_corner")
            End Get
        End Property

        Friend ReadOnly Property menu_completion_rpm() As String
            Get
                Return Text("menu_completion_rpm")
            End Get
        End Property

        Friend ReadOnly Property menu_completion_tps() As String
            Get
                Return Text("menu_completion_tps")
            End Get
        End Property

        Friend ReadOnly Property menu_magnification() As String
            Get
                Return Text("menu_magnification")
            End Get
        End Property

        Friend ReadOnly Property menu_round() As String
            Get
                Return Text("menu_round")
            End Get
        End Property

        Friend ReadOnly Property messagebox_error() As String
            Get
                Return Text("messagebox_error")
            End Get
        End Property

        Friend ReadOnly Property messagebox_infomation() As String
            Get
                Return Text("messagebox_infomation")
            End Get
        End Property

        Friend ReadOnly Property messagebox_warning() As String
            Get
                Return Text("messagebox_warning")
            End Get
        End Property

        Friend ReadOnly Property newmapname() As String
            Get
                Return Text("newmapname")
            End Get
        End Property

        Friend ReadOnly Property noReplacer_message() As String
            Get
                Return Text("noReplacer_message")
            End Get
        End Property

        Friend ReadOnly Property openfileform_title() As String
            Get
                Return Text("openfileform_title")
            End Get
        End Property

        Friend ReadOnly Property paste_invaliddata() As String
            Get
                Return Text("paste_invaliddata")
            End Get
        End Property

        Friend ReadOnly Property paste_notcolum() As String
            Get
                Return Text("paste_notcolum")
            End Get
        End Property

        Friend ReadOnly Property paste_notline() As String
            Get
                Return Text("paste_notline")
            End Get
        End Property

        Friend ReadOnly Property paste_notselect() As String
            Get
                Return Text("paste_notselect")
            End Get
        End Property

        Friend ReadOnly Property setting_value_over() As String
            Get
                Return Text("setting_value_over")
            End Get
        End Property

        Friend ReadOnly Property setting_value_under() As String
            Get
                Return Text("setting_value_under")
            End Get
        End Property

        Friend ReadOnly Property status_connect_Connect() As String
            Get
                Return Text("status_connect_Connect")
            End Get
        End Property

        Friend ReadOnly Property status_connect_Disconnect() As String
            Get
                Return Text("status_connect_Disconnect")
            End Get
        End Property

        Friend ReadOnly Property title_data_abort() As String
            Get
                Return Text("title_data_abort")
            End Get
        End Property

        Friend ReadOnly Property title_data_ing() As String
            Get
                Return Text("title_data_ing")
            End Get
        End Property

        Friend ReadOnly Property title_data_read() As String
            Get
                Return Text("title_data_read")
            End Get
        End Property

        Friend ReadOnly Property title_data_verify() As String
            Get
                Return Text("title_data_verify")
            End Get
        End Property

        Friend ReadOnly Property title_data_write() As String
            Get
                Return Text("title_data_write")
            End Get
        End Property

        Friend ReadOnly Property title_setting_read() As String
            Get
                Return Text("title_setting_read")
            End Get
        End Property

        Friend ReadOnly Property injection_sub() As Global.System.Drawing.Icon
            Get
                Return LoadIcon("injection_sub")
            End Get
        End Property

        Friend ReadOnly Property injection_full() As Global.System.Drawing.Icon
            Get
                Return LoadIcon("injection_full")
            End Get
        End Property

        Friend ReadOnly Property ignition_pro() As Global.System.Drawing.Icon
            Get
                Return LoadIcon("ignition_pro")
            End Get
        End Property

        Friend ReadOnly Property ignition_regurer() As Global.System.Drawing.Icon
            Get
                Return LoadIcon("ignition_regurer")
            End Get
        End Property

        Friend ReadOnly Property input_invaliddata() As String
            Get
                Return Text("input_invaliddata")
            End Get
        End Property

        Friend ReadOnly Property file_unknown_type() As String
            Get
                Return Text("file_unknown_type")
            End Get
        End Property

        Friend ReadOnly Property file_read_error() As String
            Get
                Return Text("file_read_error")
            End Get
        End Property

        Friend ReadOnly Property file_write_error() As String
            Get
                Return Text("file_write_error")
            End Get
        End Property
    End Module
End Namespace
