''' <summary>
''' Public one-letter String constants, each a distinct calculation-type code, usable project-wide
''' without the module name.
''' </summary>
Friend Module FolhaHelperMod
    Public Const gcTpCalcFolha = "F"
    Public Const gcTpCalcAdiant = "A"
    Public Const gcTpCalc13Parc1SalAtual = "P"
    Public Const gcTpCalc13Parc1 = "Q"
    Public Const gcTpCalc13Parc2 = "S"
    Public Const gcTpCalcFeriasColet = "V"
    Public Const gcTpCalcRescColet = "R"
     
End Module
