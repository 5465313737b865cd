''' <summary>
''' The value of each bit of a byte, highest first as DecodeGK_SB1V20 tests them: bv_1 is bit 0 and
''' bv_128 is bit 7 of the switch box status.
''' </summary>
Public Enum BitValues
    bv_1 = 1
    bv_2 = 2
    bv_4 = 4
    bv_8 = 8
    bv_16 = 16
    bv_32 = 32
    bv_64 = 64
    bv_128 = 128
End Enum
