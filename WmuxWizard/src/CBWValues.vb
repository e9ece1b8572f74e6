' Channel bandwidths in MHz, as LinkWizd2000 compares the desired CBW text (getDesiredCBWValue) with
' them for the HSS services check. The 5+5 MHz pair is taken as its 5 MHz channel width.
Friend Enum CBWValues As Integer
    eFivePlusFiveMHz = 5
    eTenMHz = 10
End Enum
