' Stand-in for the maker's Valnenix library: the kinds of tachograph file that TachographFile recognises.

Namespace Valnenix.Files

    Public Enum Types
        ' Anything that is not one of the kinds below (empty, malformed, other card type).
        Unknown = 0
        ' Driver card download (card type 1).
        CardDriverActivity = 1
        ' Control card (type 3) or company card (type 4) download.
        CardTachographData = 2
        ' Workshop card download (card type 2).
        CardWorkshop = 3
        ' Vehicle unit download (starts with 76h and a transfer type).
        VehicleUnitRecord = 4
    End Enum

End Namespace
