Imports GalroVio
Imports System.Windows.Forms


Namespace Global.AlroTo

Public Enum AlroToOrientation
    Horizontal
    Vertical
End Enum


Friend Enum AlroToArrowButtonState
    UpNormal
    UpHot
    UpActive
    UpPressed

    UpDisabled

    ''' <summary>
    ''' Down states take values 5 to 9, up states 0 to 4.
    ''' </summary>
    DownNormal
    DownHot
    DownActive
    DownPressed

    DownDisabled
End Enum

Friend Enum AlroToState
    Normal
    Hot
    Active
    Pressed

    Disabled

End Enum

End Namespace
