''' <summary>
''' Values shared by the search windows: the lookup grid and the calendar leave the chosen value
''' here, and the filter that opened them reads it after they close.
''' </summary>
Public Module DG_VariabiliComuni

    Public ValoreDelCampoDiRicerca As String = ""

End Module
