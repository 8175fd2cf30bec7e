Namespace My.Resources

    ''' <summary>
    ''' The images of the project, embedded in the assembly.
    ''' </summary>
    Friend Class Resources

        ''' <summary>
        ''' Blank placeholder image.
        ''' </summary>
        Friend Shared ReadOnly Property warning() As System.Drawing.Bitmap
            Get
                Return New System.Drawing.Bitmap(GetType(Resources).Assembly.GetManifestResourceStream("LorlaVel.RMSHooks.warning.png"))
            End Get
        End Property

    End Class

End Namespace
