''' <summary>Specifies the aspect ratio of the video.</summary>
''' <remarks>When set as something other than 'Free' the control's Height is set automatically. Set to 'Free' to change the Height propery manually.</remarks>
Public Enum AspectRatio

    ''' <summary>The user can change the control's Height property manually.</summary>
    Free

    ''' <summary>The 16 x 9 widescreen aspect ratio.</summary>
    R16_9

    ''' <summary>The 4 x 3 aspect ratio.</summary>
    R4_3

End Enum
