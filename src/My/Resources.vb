Namespace My.Resources

    'The program's icon, embedded in App.exe as the resource vu.ico.
    Friend Module Resources
        Friend ReadOnly Property vu() As System.Drawing.Icon
            Get
                Return New System.Drawing.Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("vu.ico"))
            End Get
        End Property
    End Module
End Namespace
