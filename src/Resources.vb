' Lightning.png is a blank placeholder for the Update button's image.
Friend Module Resources

    Friend ReadOnly Property Lightning() As Bitmap
        Get
            Return New Bitmap(GetType(Resources).Assembly.GetManifestResourceStream("Lightning.png"))
        End Get
    End Property

End Module
