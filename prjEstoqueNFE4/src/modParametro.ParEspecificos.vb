Partial Module modParametro

    ' Read from SysParametro in gSUB_PegaParametro (modDBNew).
    Public gParVarigTravel                    As Integer
    Public gParFlaJNG                         As Integer

End Module
