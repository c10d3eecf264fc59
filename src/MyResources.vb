Namespace My.Resources

    ''' <summary>
    ''' The program's art, read from the files embedded in the assembly.
    ''' </summary>
    Friend Module Resources

        Friend ReadOnly Property QUANEVEL() As Icon
            Get
                Return New Icon(GetType(Resources).Assembly.GetManifestResourceStream("QuaneVel.QUANEVEL.ico"))
            End Get
        End Property

        Friend ReadOnly Property QuaneVelSplash() As Image
            Get
                Return New Bitmap(GetType(Resources).Assembly.GetManifestResourceStream("QuaneVel.QuaneVelSplash.png"))
            End Get
        End Property

    End Module

End Namespace
