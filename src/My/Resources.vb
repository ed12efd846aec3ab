Namespace My.Resources

    'The program's icon, embedded from My\vu.ico: a blank placeholder, as the icon's art is missing.
    Friend Module Resources
        Friend ReadOnly Property vu() As System.Drawing.Icon
            Get
                Return New System.Drawing.Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("vu.ico"))
            End Get
        End Property
    End Module
End Namespace
