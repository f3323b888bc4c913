Namespace My.Resources

    'The tray icons, read from the .ico files embedded beside this file. Connected.ico and
    'Disconnected.ico are plain placeholders: the original art is missing.
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Friend ReadOnly Property Connected() As System.Drawing.Icon
            Get
                Return GetIcon("Connected.ico")
            End Get
        End Property

        Friend ReadOnly Property Disconnected() As System.Drawing.Icon
            Get
                Return GetIcon("Disconnected.ico")
            End Get
        End Property

        Private Function GetIcon(ByVal i_sName As String) As System.Drawing.Icon
            Return New System.Drawing.Icon(GetType(Resources).Assembly.GetManifestResourceStream(i_sName))
        End Function
    End Module
End Namespace
