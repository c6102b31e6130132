Imports System.IO
Imports ClosedXML.Excel
Imports GalmelioServices.GLOBAL_.MFA
Imports Xunit

''' <summary>
''' Each test makes its own application with its own profiles, so the form lists only the profiles
''' that test inserted.
''' </summary>
Public Class ConfigMfaPerfisTests
    Inherits DialogTest

    ''' <summary>
    ''' Counter behind the application ids, starting at zero so the first id is 1. Interlocked keeps
    ''' the ids distinct if tests run at the same time.
    ''' </summary>
    Private Shared _ultimaAplicacao As Integer

    ''' <summary>A new application with the profiles named; returns its id.</summary>
    Private Shared Function NewAplicacao(ParamArray perfis As String()) As Integer
        Dim id = Threading.Interlocked.Increment(_ultimaAplicacao)
        For Each nome In perfis
            Sql("INSERT INTO perfis (id_aplicacao, nome) VALUES (@p0, @p1)", id, nome)
        Next
        Return id
    End Function

    Private Shared Function NewConfig(idAplicacao As Integer, Optional autor As String = "admin") As ConfigMfaPerfis
        Dim form = Open(New ConfigMfaPerfis(autor, Ip))
        form.Populate(idAplicacao)
        Return form
    End Function

    Private Shared Function Obrigatorio(idAplicacao As Integer, nome As String) As Object
        Return Sql("SELECT o.is_obrigatorio FROM mfa_perfil_obrigatorio o JOIN perfis p ON p.id = o.id_perfil WHERE p.id_aplicacao = @p0 AND p.nome = @p1", idAplicacao, nome)
    End Function

    <Fact>
    Public Sub Populate_ListsProfilesWithCounter_SelectAllAndSaveStoreEveryRow()
        Dim app = NewAplicacao("Aluno", "Docente", "Secretaria")
        ' Docente is made obligatory before the form opens, so the counter starts at 1 of 3.
        MfaConfigService.SetPerfilMfaObrigatorio(CInt(Sql("SELECT id FROM perfis WHERE id_aplicacao = @p0 AND nome = 'Docente'", app)), True, "admin", Ip)
        Dim form = NewConfig(app)
        Assert.Equal({"Aluno", "Docente", "Secretaria"}, form.dgvPerfis.Rows.Cast(Of Windows.Forms.DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value)))
        Assert.Equal("Total: 3 perfis | 1 com MFA obrigatório", form.lblTotal.Text)

        ' Select all sets every row's checkbox cell, so the counter reads 3. Clearing Docente's
        ' cell then drops it to 2, which shows that the label also follows cell edits.
        form.chkSelecionarTudo.Checked = True
        Assert.Equal("Total: 3 perfis | 3 com MFA obrigatório", form.lblTotal.Text)
        form.dgvPerfis.Rows(1).Cells(1).Value = False
        Assert.Equal("Total: 3 perfis | 2 com MFA obrigatório", form.lblTotal.Text)

        ' Saving writes every row, including False for Docente, which was True in the database
        ' before.
        Click(form.btnGravar)
        Assert.Contains("gravadas com sucesso", Answer())
        Assert.Equal(True, Obrigatorio(app, "Aluno"))
        Assert.Equal(False, Obrigatorio(app, "Docente"))
        Assert.Equal(True, Obrigatorio(app, "Secretaria"))
        Assert.Equal("Total: 3 perfis | 2 com MFA obrigatório", form.lblTotal.Text)
    End Sub

    <Fact>
    Public Sub History_ShowsWhoChangedWhichProfileWhenAndFromWhere_OnlyForChanges()
        ' A fresh user as author makes the login unique, so filtering the history by it finds only
        ' this test's lines.
        Dim autor = NewUser()
        Dim app = NewAplicacao("Perfil " & autor.Login)
        Dim form = NewConfig(app, autor.Login)
        form.dgvPerfis.Rows(0).Cells(1).Value = True
        Click(form.btnGravar)
        Answer()
        ' The second save changes nothing and must add no line, which Single checks below.
        Click(form.btnGravar)
        Answer()

        ' A new form opened as admin still lists the entry, so the history outlives the form that
        ' wrote it.
        Dim linhas = NewConfig(app).lstDecisaoGlobal.Items.Cast(Of String)().Where(Function(l) l.Contains(autor.Login)).ToList()
        Assert.Equal(
            $"✅ {DateTime.Now:dd/MM/yyyy HH:mm}  [{autor.Login}]  –  Perfil 'Perfil {autor.Login}': MFA obrigatório  [IP: {Ip}]",
            linhas.Single())
    End Sub

    <Fact>
    Public Sub Export_SavesTheApplicationsUsersAsXlsx_OrSaysThereAreNone()
        Dim vazia = NewConfig(NewAplicacao("Vazio"))
        Click(vazia.btnExportarExcel)
        Assert.Contains("Não existem utilizadores", Answer())

        Dim user = NewUser()
        Dim app = NewAplicacao("Aluno")
        ' Links the user to every profile of the new application, here only Aluno, so the export
        ' has exactly one user.
        Sql("INSERT INTO utilizador_perfis SELECT @p0, id FROM perfis WHERE id_aplicacao = @p1", user.Id, app)
        MfaDataService.SaveEmailMethod(user.Id, user.Login, Ip)
        Dim ficheiro = Path.Combine(Gizmox.WebGUI.Forms.Form.DownloadsFolder, "MFA_Utilizadores_GalmelioAlunos.xlsx")
        ' Deleting the file first makes sure the workbook read below is the one this click wrote.
        File.Delete(ficheiro)
        Click(NewConfig(app).btnExportarExcel)

        Using livro As New XLWorkbook(ficheiro)
            Dim linha = livro.Worksheet(1).Row(2)
            Assert.Equal({user.Login, user.Login & "@escola.example", "Aluno", "Não", "Sim", "Email"},
                         Enumerable.Range(1, 6).Select(Function(c) linha.Cell(c).GetString()))
            ' An empty third row shows that no other user went into the sheet.
            Assert.True(livro.Worksheet(1).Row(3).IsEmpty())
        End Using
    End Sub

End Class
