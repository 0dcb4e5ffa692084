' The caller's own entities for PribeVio's small ORM: one property per column (named and typed as
' the table's reader gives it) and one dbRelation to the patient's insurer.
Imports PribeVio

Public Class Paciente
    Inherits dbEntidade
    <dbAttribute("CodPaciente", "Código", True)> Public Property CodPaciente As Integer
    <dbAttribute("Nome", "Nome", False)> Public Property Nome As String
    <dbAttribute("CodConvenio", "Convênio", False)> Public Property CodConvenio As Short
    <dbRelation("CodConvenio", "CodConvenio", "CONVENIO")> Public Property Convenio As Convenio
End Class

Public Class Convenio
    Inherits dbEntidade
    <dbAttribute("CodConvenio", "Código", True)> Public Property CodConvenio As Short
    <dbAttribute("NomeConvenio", "Nome", False)> Public Property NomeConvenio As String
End Class
