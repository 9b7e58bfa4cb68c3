Namespace My.Resources
    ''' <summary>
    ''' The project's own resources, embedded in the assembly. FIcon.ico is a blank placeholder.
    ''' </summary>
    Friend Module Resources
        ''' <summary>
        ''' The default icon of a HyperAero form. Each read gives a new Icon.
        ''' </summary>
        Friend ReadOnly Property FIcon() As Icon
            Get
                Using s = GetType(Resources).Assembly.GetManifestResourceStream("ElroDor.Fixed.Forms.FIcon.ico")
                    Return New Icon(s)
                End Using
            End Get
        End Property
    End Module
End Namespace
