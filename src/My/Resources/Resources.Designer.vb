Namespace My.Resources

    '''<summary>
    '''   強く型付けされたリソース クラスは、文字列の検索などを行うためのものです。
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''   このクラスで使用されているキャッシュされた ResourceManager インスタンスを返します。
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("DMM8update.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''   厳密に型指定されたこのリソース クラスを使用して、すべての検索リソースにアクセスします。
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        '''<summary>
        '''   System.Drawing.Bitmap 型のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property _7481_per20() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("7481_per20", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FILE_FILTER() As String
            Get
                Return ResourceManager.GetString("FILE_FILTER", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MSG_ABORT() As String
            Get
                Return ResourceManager.GetString("MSG_ABORT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MSG_DBMODE_ERR() As String
            Get
                Return ResourceManager.GetString("MSG_DBMODE_ERR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MSG_DLMODE_ERR() As String
            Get
                Return ResourceManager.GetString("MSG_DLMODE_ERR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MSG_ERR_FILE_NOTFOUND() As String
            Get
                Return ResourceManager.GetString("MSG_ERR_FILE_NOTFOUND", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MSG_FAIL_OPEN() As String
            Get
                Return ResourceManager.GetString("MSG_FAIL_OPEN", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MSG_FAILED() As String
            Get
                Return ResourceManager.GetString("MSG_FAILED", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MSG_ID_UNMATCH() As String
            Get
                Return ResourceManager.GetString("MSG_ID_UNMATCH", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MSG_IDN_RCV_ERR() As String
            Get
                Return ResourceManager.GetString("MSG_IDN_RCV_ERR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MSG_IDN_SEND_ERR() As String
            Get
                Return ResourceManager.GetString("MSG_IDN_SEND_ERR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MSG_IF_ERROR() As String
            Get
                Return ResourceManager.GetString("MSG_IF_ERROR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MSG_INIT_PARAM() As String
            Get
                Return ResourceManager.GetString("MSG_INIT_PARAM", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MSG_LANG_ERR() As String
            Get
                Return ResourceManager.GetString("MSG_LANG_ERR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MSG_LATEST_VER() As String
            Get
                Return ResourceManager.GetString("MSG_LATEST_VER", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MSG_MULTI_FILE() As String
            Get
                Return ResourceManager.GetString("MSG_MULTI_FILE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MSG_MULTI_TARG() As String
            Get
                Return ResourceManager.GetString("MSG_MULTI_TARG", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MSG_NO_TARGET() As String
            Get
                Return ResourceManager.GetString("MSG_NO_TARGET", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MSG_NO_USB() As String
            Get
                Return ResourceManager.GetString("MSG_NO_USB", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MSG_RAM_FAIL() As String
            Get
                Return ResourceManager.GetString("MSG_RAM_FAIL", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MSG_RCV_ERR() As String
            Get
                Return ResourceManager.GetString("MSG_RCV_ERR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MSG_RECOVER_DONE() As String
            Get
                Return ResourceManager.GetString("MSG_RECOVER_DONE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MSG_RELAY_DONE() As String
            Get
                Return ResourceManager.GetString("MSG_RELAY_DONE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MSG_SAVE_DONE() As String
            Get
                Return ResourceManager.GetString("MSG_SAVE_DONE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MSG_SAVING_DATA() As String
            Get
                Return ResourceManager.GetString("MSG_SAVING_DATA", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MSG_SAVING_RELAY_CNT() As String
            Get
                Return ResourceManager.GetString("MSG_SAVING_RELAY_CNT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MSG_SEND_ERR() As String
            Get
                Return ResourceManager.GetString("MSG_SEND_ERR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MSG_SEND_ERROR() As String
            Get
                Return ResourceManager.GetString("MSG_SEND_ERROR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MSG_SRC_EMPTY() As String
            Get
                Return ResourceManager.GetString("MSG_SRC_EMPTY", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MSG_TERMINATED() As String
            Get
                Return ResourceManager.GetString("MSG_TERMINATED", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MSG_WRITING_RELAY_CNT() As String
            Get
                Return ResourceManager.GetString("MSG_WRITING_RELAY_CNT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MYNAME() As String
            Get
                Return ResourceManager.GetString("MYNAME", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property UNIT_HOUR() As String
            Get
                Return ResourceManager.GetString("UNIT_HOUR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property UNIT_MIN() As String
            Get
                Return ResourceManager.GetString("UNIT_MIN", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property UNIT_SEC() As String
            Get
                Return ResourceManager.GetString("UNIT_SEC", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
