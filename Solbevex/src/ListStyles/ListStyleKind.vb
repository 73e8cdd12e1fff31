Namespace ListStyles
    ''' <summary>
    ''' Which icon strip a ListStyleDropDown shows: the numbering styles or the bullet styles.
    ''' </summary>
    Friend Enum ListStyleKind
        ListDropDown
        BulletDropDown
    End Enum
End Namespace
