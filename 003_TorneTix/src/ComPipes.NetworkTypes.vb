''' <summary>
''' The network part types NetworkStyles takes (0 = pipe families, 1 = structure families).
''' </summary>
Partial Module ComPipes
    Public Enum enmNetTyp
        Pipe = 0
        [Structure] = 1
    End Enum
End Module
