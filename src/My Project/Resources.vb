Namespace My.Resources
    ''' <summary>
    ''' Stand-in for the program's logo resource: a blank placeholder image.
    ''' </summary>
    Friend Module Resources
        Friend ReadOnly Property Logo As Bitmap
            Get
                Return New Bitmap(350, 180)
            End Get
        End Property
    End Module
End Namespace
