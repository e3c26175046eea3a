Public Enum FavoritesImages
    ClosedFolder
    OpenFolder
    ClosedFolderDefault
    OpenFolderDefault
    'Following cards keep their order and spacing so they can be accessed arithmetically
    BaseCardValue
    ''' <summary>
    ''' YellowCard equals BaseCardValue (4); GrayCard is BaseCardValue plus 6.
    ''' </summary>
    YellowCard = FavoritesImages.BaseCardValue
    OrangeCard
    PurpleCard
    BlueCard
    GreenCard
    PinkCard
    GrayCard
End Enum
