Namespace Palettes
    ''' <summary>
    ''' The colour sets a palette drop-down can show. Standard is the default palette (1).
    ''' </summary>
    Public Enum PaletteKind
        Standard = 1
        WebColors64
        WebColors32
        WebColors16
        GrayScale
        Foreground
    End Enum
End Namespace
