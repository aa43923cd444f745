' Stand-in for the FontAwesome.Sharp package (not served by the registry): an IconButton that
' shows its text; the icon glyph is a blank placeholder.
Imports System.Drawing
Imports System.Windows.Forms

Namespace FontAwesome.Sharp

    Public Enum IconChar
        None
        ArrowRotateLeft
        BasketShopping
        BoxesPacking
        BoxOpen
        ChartColumn
        ChartLine
        CloudArrowUp
        FileInvoice
        HouseChimney
        MoneyBillWave
        Print
        ScrewdriverWrench
        Tags
        Truck
        TruckFast
        UserCheck
        UserPlus
        UsersGear
        Wallet
    End Enum

    Public Enum IconFont
        Auto
    End Enum

    Public Class IconButton
        Inherits Button

        Public Property IconChar As IconChar
        Public Property IconColor As Color
        Public Property IconFont As IconFont
        Public Property IconSize As Integer
    End Class

End Namespace
