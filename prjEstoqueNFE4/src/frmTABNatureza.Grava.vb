Imports ixdeZa.Combo.cmbItem
Imports System.Data.SqlClient

Partial Public Class frmTABNatureza
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Validates the form, then builds in x a list of "Column = value ; " pairs.
    ''' gFunInsertUpdate(x, 0) turns that list into the INSERT part and gFunInsertUpdate(x, 1) into
    ''' the SET part. The steps then run in order: save the SysNatOperacao row, clear the default
    ''' flag on the rest of its group, save the per-state rows of sprCFO in one batch, refresh the
    ''' list row, and finally redo the items of an open sales note. Any failure before the batch
    ''' leaves the form open.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        Dim I                               As Integer
        Dim x, y                            As String
        Dim vUF                             As String
        Dim vAliICMS, vAliICMSInt, vAliFCP  As Decimal
        Dim vObservacao, vObsCorNot         As String
        Dim vRedMVA                         As Decimal
        Dim rs                              As SqlDataReader = Nothing
        ' Holds the UPDATE that clears FlaPadrao on the other records of the same group. It is
        ' built here but only run after this record is saved, with this record's own code
        ' excluded.
        Dim vSqlPadrao                      As String = ""

        ' The IPI CST is required both when inserting and when updating.
        If cboTipoIPI.SelectedIndex < 0 Then
            MsgBox("Deve-se preencher o CST do IPI")
            cboTipoIPI.Focus()
            Exit Sub
        End If

        ' The CFOP code is checked only for a new record. On an update the code is taken as it
        ' stands.
        If mnAddRec = -1 Then
            ' The first digit must be 1, 2 or 3 (entries) or 5, 6 or 7 (exits). These are the
            ' digits the FlaEnt/FlaOutUF branches below handle.
            If Mid(txtCodHis.Text, 1, 1) <> "1" And Mid(txtCodHis.Text, 1, 1) <> "2" And Mid(txtCodHis.Text, 1, 1) <> "3" And Mid(txtCodHis.Text, 1, 1) <> "5" And Mid(txtCodHis.Text, 1, 1) <> "6" And Mid(txtCodHis.Text, 1, 1) <> "7" Then
                MsgBox("Código da CFOP incorreta")
                Exit Sub
            End If

            ' The value must have 6 characters. That is the length the list query at the end
            ' formats as d.ddd-dd.
            If Len(gFunGetValor_masked(txtCodHis)) <> 6 Then
                MsgBox("Código da CFOP incorreta")
                Exit Sub
            End If
        End If

        ' A default record is unique within its group: same out-of-state flag, sale mode, tax
        ' regime, substitution flag and CST as this one.
        If chkPadrao.Checked Then
            y = ""
            y = y & "UPDATE "
            y = y & "   SysNatOperacao "
            y = y & "SET "
            y = y & "   FlaPadrao = 0 "
            y = y & "WHERE "
            ' Codes starting with 2 or 6 belong to the FlaOutUF = 1 group, matching the FlaOutUF
            ' this record saves below. All other first digits belong to the FlaOutUF = 0 group.
            If Mid(txtCodHis.Text, 1, 1) = "2" Or Mid(txtCodHis.Text, 1, 1) = "6" Then y = y & "   FlaOutUF = 1 AND "
            If Mid(txtCodHis.Text, 1, 1) <> "2" And Mid(txtCodHis.Text, 1, 1) <> "6" Then y = y & "   FlaOutUF = 0 AND "
            y = y & "   FlaModoVenda = " & Str(cboModoVenda.SelectedIndex) & " AND "
            y = y & "   FlaRegTrib   = " & Str(CboRegTrib.SelectedIndex) & " AND "
            ' These indexes are exactly the ones whose branch below saves FlaSubTrib = 1
            ' unconditionally.
            If cboTipoOpe.SelectedIndex = 5 Or cboTipoOpe.SelectedIndex = 7 Or cboTipoOpe.SelectedIndex = 13 Or cboTipoOpe.SelectedIndex = 18 Or cboTipoOpe.SelectedIndex = 19 Or cboTipoOpe.SelectedIndex = 20 Then
                y = y & "   FlaSubTrib   = 1 "
            Else
                y = y & "   FlaSubTrib   = 0 "
            End If

            ' Uses the same index-to-CST mapping as the save, for example index 6 matches CST
            ' '20'. Indexes 0 to 4 save CST '' and so match an empty or '00' CST.
            If cboTipoOpe.SelectedIndex = 5 Then
                y = y & "   AND CST = '10' "
            ElseIf cboTipoOpe.SelectedIndex = 6 Then
                y = y & "   AND CST = '20' "
            ElseIf cboTipoOpe.SelectedIndex = 7 Then
                y = y & "   AND CST = '30' "
            ElseIf cboTipoOpe.SelectedIndex = 8 Then
                y = y & "   AND CST = '40' "
            ElseIf cboTipoOpe.SelectedIndex = 9 Then
                y = y & "   AND CST = '41' "
            ElseIf cboTipoOpe.SelectedIndex = 10 Then
                y = y & "   AND CST = '50' "
            ElseIf cboTipoOpe.SelectedIndex = 11 Then
                y = y & "   AND CST = '51' "
            ElseIf cboTipoOpe.SelectedIndex = 12 Then
                y = y & "   AND CST = '60' "
            ElseIf cboTipoOpe.SelectedIndex = 13 Then
                y = y & "   AND CST = '70' "
            ElseIf cboTipoOpe.SelectedIndex = 14 Then
                y = y & "   AND CST = '90' "
            ElseIf cboTipoOpe.SelectedIndex = 15 Then
                y = y & "   AND CST = '101' "
            ElseIf cboTipoOpe.SelectedIndex = 16 Then
                y = y & "   AND CST = '102' "
            ElseIf cboTipoOpe.SelectedIndex = 17 Then
                y = y & "   AND CST = '103' "
            ElseIf cboTipoOpe.SelectedIndex = 18 Then
                y = y & "   AND CST = '201' "
            ElseIf cboTipoOpe.SelectedIndex = 19 Then
                y = y & "   AND CST = '202' "
            ElseIf cboTipoOpe.SelectedIndex = 20 Then
                y = y & "   AND CST = '203' "
            ElseIf cboTipoOpe.SelectedIndex = 21 Then
                y = y & "   AND CST = '300' "
            ElseIf cboTipoOpe.SelectedIndex = 22 Then
                y = y & "   AND CST = '400' "
            ElseIf cboTipoOpe.SelectedIndex = 23 Then
                y = y & "   AND CST = '500' "
            ElseIf cboTipoOpe.SelectedIndex = 24 Then
                y = y & "   AND CST = '900' "
            Else
                y = y & "   AND (COALESCE(CST,'') = '' OR COALESCE(CST,'') = '00') "
            End If
            vSqlPadrao = y
        End If

        ' The same pair list feeds both the INSERT and the UPDATE. Text values are quoted and
        ' passed through gFunTrataAspa.
        x = ""

        x = x & "CodCfo     = '" & gFunGetValor_masked(txtCodHis) & "' ; "
        x = x & "NomCfo     = '" & gFunTrataAspa(txtDesHis.Text) & "' ; "
        x = x & "ComNat     = '" & gFunTrataAspa(txtComNat.Text) & "' ; "

        ' FlaEnt comes from the first digit: 1, 2 and 3 are entries, 5, 6 and 7 are exits.
        ' FlaOutUF is 1 only for 2 and 6. For example, a code starting with 6 gives FlaEnt 0 and
        ' FlaOutUF 1.
        If Mid(txtCodHis.Text, 1, 1) = "1" Then   '1 - Entrada dentro do estado
            x = x & "FlaEnt     = 1 ; "
            x = x & "FlaOutUF   = 0 ; "
        ElseIf Mid(txtCodHis.Text, 1, 1) = "2" Then   '2 - Entrada fora do estado
            x = x & "FlaEnt     = 1 ; "
            x = x & "FlaOutUF   = 1 ; "
        ElseIf Mid(txtCodHis.Text, 1, 1) = "3" Then   '3 - Entrada de importação
            x = x & "FlaEnt     = 1 ; "
            x = x & "FlaOutUF   = 0 ; "
        ElseIf Mid(txtCodHis.Text, 1, 1) = "5" Then   '5 - Saída dentro do estado
            x = x & "FlaEnt     = 0 ; "
            x = x & "FlaOutUF   = 0 ; "
        ElseIf Mid(txtCodHis.Text, 1, 1) = "6" Then   '6 - Saída fora do estado
            x = x & "FlaEnt     = 0 ; "
            x = x & "FlaOutUF   = 1 ; "
        ElseIf Mid(txtCodHis.Text, 1, 1) = "7" Then   '7 - Saída de exportação
            x = x & "FlaEnt     = 0 ; "
            x = x & "FlaOutUF   = 0 ; "
        End If
        ' With no enquadramento chosen the column is NULL. Otherwise the value is padded to three
        ' digits, so a value of 2 is stored as '002'.
        If cboEnqIPI.SelectedIndex = -1 Then
            x = x & "cEnqIPI = NULL ;"
        Else
            x = x & "cEnqIPI = '" & Format(cboEnqIPI.SelectedValue, "000") & "' ;"
        End If

        ' A selected value of 0 means no IPI CST and is stored as NULL. Otherwise it gets two
        ' digits, so 1 becomes '01'.
        If cboTipoIPI.SelectedValue = 0 Then
            x = x & "CSTIPI = NULL ;"
        Else
            x = x & "CSTIPI = '" & Format(cboTipoIPI.SelectedValue, "00") & "' ;"
        End If

        ' The PIS combo value is a code. -1 stores NULL, 0 takes the rate typed in txtAliPIS, and
        ' -7 stores zero. Any other value is written as the rate itself.
        If cboTipoPIS.SelectedValue = -1 Then
            x = x & "AliPIS  = NULL ;"
        ElseIf cboTipoPIS.SelectedValue = 0 Then
            ' Str always writes a period as the decimal separator, whatever the locale. For
            ' example, 1.65 becomes " 1.65", with a leading space that SQL ignores.
            x = x & "AliPIS  = " & Str(gFunVal(txtAliPIS.Text)) & " ;"
        ElseIf cboTipoPIS.SelectedValue = -7 Then
            x = x & "AliPIS  = 0 ;"
        Else
            x = x & "AliPIS  = " & Trim(cboTipoPIS.SelectedValue) & " ;"
        End If

        ' Same coding as for PIS, applied to COFINS and txtAliCofins.
        If cboTipoCOFINS.SelectedValue = -1 Then
            x = x & "AliCofins  = NULL ;"
        ElseIf cboTipoCOFINS.SelectedValue = 0 Then
            x = x & "AliCofins  = " & Str(gFunVal(txtAliCofins.Text)) & " ;"
        ElseIf cboTipoCOFINS.SelectedValue = -7 Then
            x = x & "AliCofins  = 0 ;"
        Else
            x = x & "AliCofins  = " & Trim(cboTipoCOFINS.SelectedValue) & " ;"
        End If

        ' Every operation type writes the full set of ICMS columns, so changing the type
        ' overwrites values left by the previous type. The reduction, credit and checkbox values
        ' are read only for the types whose boxes mSubMostraCampos shows.
        If cboTipoOpe.SelectedIndex = 0 Then
            x = x & "FlaImp     = 0 ; "
            x = x & "FlaDev     = 0 ; "
            x = x & "FlaSimRem  = 0 ; "
            x = x & "FlaServ    = 0 ; "
            x = x & "FlaSubTrib = 0 ; "
            x = x & "FlaNaoICMS = 0 ; "
            x = x & "CST        = '' ; "
            x = x & "RedICMS    = 0 ; "
            x = x & "RedICMSST  = 0 ; "
            x = x & "FlaTipICMS = 0 ; "
            x = x & "AliICMSCreSN = 0 ; "
            x = x & "FlaNaoTot    = 0 ; "
            x = x & "FlaNaoFat    = 0 ; "
        ElseIf cboTipoOpe.SelectedIndex = 1 Then
            x = x & "FlaImp     = 0 ; "
            x = x & "FlaDev     = 0 ; "
            x = x & "FlaSimRem  = 0 ; "
            x = x & "FlaServ    = 1 ; "
            x = x & "FlaSubTrib = 0 ; "
            x = x & "FlaNaoICMS = 0 ; "
            x = x & "CST        = '' ; "
            x = x & "RedICMS    = 0 ; "
            x = x & "RedICMSST  = 0 ; "
            x = x & "FlaTipICMS = 0 ; "
            x = x & "AliICMSCreSN = 0 ; "
            x = x & "FlaNaoTot    = 0 ; "
            x = x & "FlaNaoFat    = 0 ; "
        ElseIf cboTipoOpe.SelectedIndex = 2 Then
            x = x & "FlaImp     = 0 ; "
            x = x & "FlaDev     = 0 ; "
            x = x & "FlaSimRem  = 1 ; "
            x = x & "FlaServ    = 0 ; "
            x = x & "FlaSubTrib = 0 ; "
            x = x & "FlaNaoICMS = " & Trim(IIf(chkNaoICMS.Checked, 1, 0)) & " ; "
            x = x & "CST        = '' ; "
            x = x & "RedICMS    = 0 ; "
            x = x & "RedICMSST  = 0 ; "
            x = x & "FlaTipICMS = 0 ; "
            x = x & "AliICMSCreSN = 0 ; "
            x = x & "FlaNaoTot    = 0 ; "
            x = x & "FlaNaoFat    = 0 ; "
        ElseIf cboTipoOpe.SelectedIndex = 3 Then
            x = x & "FlaImp     = 0 ; "
            x = x & "FlaDev     = 1 ; "
            x = x & "FlaSimRem  = 0 ; "
            x = x & "FlaServ    = 0 ; "
            x = x & "FlaSubTrib = 0 ; "
            x = x & "FlaNaoICMS = 0 ; "
            x = x & "CST        = '' ; "
            x = x & "RedICMS    = 0 ; "
            x = x & "RedICMSST  = 0 ; "
            x = x & "FlaTipICMS = 0 ; "
            x = x & "AliICMSCreSN = 0 ; "
            x = x & "FlaNaoTot    = 0 ; "
            x = x & "FlaNaoFat    = 0 ; "
        ElseIf cboTipoOpe.SelectedIndex = 4 Then
            x = x & "FlaImp     = 1 ; "
            x = x & "FlaDev     = 0 ; "
            x = x & "FlaSimRem  = 1 ; "
            x = x & "FlaServ    = 0 ; "
            x = x & "FlaSubTrib = 0 ; "
            x = x & "FlaNaoICMS = 0 ; "
            x = x & "CST        = '' ; "
            ' Index 4 is the only type with both FlaImp and FlaSimRem set. It also takes its ICMS
            ' reduction from txtRedICMS.
            x = x & "RedICMS    = " & Str(txtRedICMS.Value) & " ; "
            x = x & "RedICMSST  = 0 ; "
            x = x & "FlaTipICMS = 0 ; "
            x = x & "AliICMSCreSN = 0 ; "
            x = x & "FlaNaoTot    = 0 ; "
            x = x & "FlaNaoFat    = 0 ; "
        ElseIf cboTipoOpe.SelectedIndex = 5 Then
            x = x & "FlaImp     = 0 ; "
            x = x & "FlaDev     = 0 ; "
            x = x & "FlaSimRem  = 0 ; "
            x = x & "FlaServ    = 0 ; "
            x = x & "FlaSubTrib = 1 ; "
            x = x & "FlaNaoICMS = 0 ; "
            x = x & "CST        = '10' ; "
            x = x & "RedICMS    = 0 ; "
            x = x & "RedICMSST  = " & Str(txtRedICMSST.Value) & " ; "
            x = x & "FlaTipICMS = 0 ; "
            x = x & "AliICMSCreSN = 0 ; "
            x = x & "FlaNaoTot    = 0 ; "
            x = x & "FlaNaoFat    = 0 ; "
        ElseIf cboTipoOpe.SelectedIndex = 6 Then
            x = x & "FlaImp     = 0 ; "
            x = x & "FlaDev     = 0 ; "
            x = x & "FlaSimRem  = 0 ; "
            x = x & "FlaServ    = 0 ; "
            x = x & "FlaSubTrib = 0 ; "
            x = x & "FlaNaoICMS = 0 ; "
            x = x & "CST        = '20' ; "
            x = x & "RedICMS    = " & Str(txtRedICMS.Value) & " ; "
            x = x & "RedICMSST  = 0 ; "
            x = x & "FlaTipICMS = 0 ; "
            x = x & "AliICMSCreSN = 0 ; "
            x = x & "FlaNaoTot    = 0 ; "
            x = x & "FlaNaoFat    = 0 ; "
        ElseIf cboTipoOpe.SelectedIndex = 7 Then
            x = x & "FlaImp     = 0 ; "
            x = x & "FlaDev     = 0 ; "
            x = x & "FlaSimRem  = 0 ; "
            x = x & "FlaServ    = 0 ; "
            x = x & "FlaSubTrib = 1 ; "
            x = x & "FlaNaoICMS = 1 ; "
            x = x & "CST        = '30' ; "
            x = x & "RedICMS    = 0 ; "
            x = x & "RedICMSST  = " & Str(txtRedICMSST.Value) & " ; "
            ' FlaTipICMS is 0, 1 or 2 depending on the type. Indexes 14, 21, 22 and 24 use 2.
            x = x & "FlaTipICMS =  1 ; "
            x = x & "AliICMSCreSN = 0 ; "
            x = x & "FlaNaoTot    = 0 ; "
            x = x & "FlaNaoFat    = 0 ; "
        ElseIf cboTipoOpe.SelectedIndex = 8 Then
            x = x & "FlaImp     = 0 ; "
            x = x & "FlaDev     = 0 ; "
            x = x & "FlaSimRem  = 0 ; "
            x = x & "FlaServ    = 0 ; "
            x = x & "FlaSubTrib = 0 ; "
            x = x & "FlaNaoICMS = 1 ; "
            x = x & "CST        = '40' ; "
            x = x & "RedICMS    = 0 ; "
            x = x & "RedICMSST  = 0 ; "
            x = x & "FlaTipICMS = 1 ; "
            x = x & "AliICMSCreSN = 0 ; "
            ' FlaNaoTot and FlaNaoFat follow their checkboxes only for CST 40, 41, 50, 51 and 90
            ' and CSOSN 300, 400 and 900. Every other type stores 0.
            x = x & "FlaNaoTot      = " & Str(IIf(chkFlaNaoTot.Checked, 1, 0)) & " ; "
            x = x & "FlaNaoFat      = " & Str(IIf(chkFlaNaoFat.Checked, 1, 0)) & " ; "

        ElseIf cboTipoOpe.SelectedIndex = 9 Then
            x = x & "FlaImp     = 0 ; "
            x = x & "FlaDev     = 0 ; "
            x = x & "FlaSimRem  = 0 ; "
            x = x & "FlaServ    = 0 ; "
            x = x & "FlaSubTrib = 0 ; "
            x = x & "FlaNaoICMS = 1 ; "
            x = x & "CST        = '41' ; "
            x = x & "RedICMS    = 0 ; "
            x = x & "RedICMSST  = 0 ; "
            x = x & "FlaTipICMS = 1 ; "
            x = x & "AliICMSCreSN = 0 ; "
            x = x & "FlaNaoTot      = " & Str(IIf(chkFlaNaoTot.Checked, 1, 0)) & " ; "
            x = x & "FlaNaoFat      = " & Str(IIf(chkFlaNaoFat.Checked, 1, 0)) & " ; "
        ElseIf cboTipoOpe.SelectedIndex = 10 Then
            x = x & "FlaImp     = 0 ; "
            x = x & "FlaDev     = 0 ; "
            x = x & "FlaSimRem  = 0 ; "
            x = x & "FlaServ    = 0 ; "
            x = x & "FlaSubTrib = 0 ; "
            x = x & "FlaNaoICMS = 1 ; "
            x = x & "CST        = '50' ; "
            x = x & "RedICMS    = 0 ; "
            x = x & "RedICMSST  = 0 ; "
            x = x & "FlaTipICMS = 1 ; "
            x = x & "AliICMSCreSN = 0 ; "
            x = x & "FlaNaoTot    = " & Str(IIf(chkFlaNaoTot.Checked, 1, 0)) & " ; "
            x = x & "FlaNaoFat    = " & Str(IIf(chkFlaNaoFat.Checked, 1, 0)) & " ; "
        ElseIf cboTipoOpe.SelectedIndex = 11 Then
            x = x & "FlaImp     = 0 ; "
            x = x & "FlaDev     = 0 ; "
            x = x & "FlaSimRem  = 0 ; "
            x = x & "FlaServ    = 0 ; "
            x = x & "FlaSubTrib = 0 ; "
            x = x & "FlaNaoICMS = " & Trim(IIf(chkNaoICMS.Checked, 1, 0)) & " ; "
            x = x & "CST        = '51' ; "
            x = x & "RedICMS    = " & Str(txtRedICMS.Value) & " ; "
            x = x & "RedICMSST  = 0 ; "
            x = x & "FlaTipICMS = 0 ; "
            x = x & "AliICMSCreSN = 0 ; "
            x = x & "FlaNaoTot    = " & Str(IIf(chkFlaNaoTot.Checked, 1, 0)) & " ; "
            x = x & "FlaNaoFat    = " & Str(IIf(chkFlaNaoFat.Checked, 1, 0)) & " ; "
        ElseIf cboTipoOpe.SelectedIndex = 12 Then
            x = x & "FlaImp     = 0 ; "
            x = x & "FlaDev     = 0 ; "
            x = x & "FlaSimRem  = 0 ; "
            x = x & "FlaServ    = 0 ; "
            x = x & "FlaSubTrib = 0 ; "
            x = x & "FlaNaoICMS = 1 ; "
            x = x & "CST        = '60' ; "
            x = x & "RedICMS    = 0 ; "
            x = x & "RedICMSST  = 0 ; "
            x = x & "FlaTipICMS = 0 ; "
            x = x & "AliICMSCreSN = 0 ; "
            x = x & "FlaNaoTot    = 0 ; "
            x = x & "FlaNaoFat    = 0 ; "
        ElseIf cboTipoOpe.SelectedIndex = 13 Then
            x = x & "FlaImp     = 0 ; "
            x = x & "FlaDev     = 0 ; "
            x = x & "FlaSimRem  = 0 ; "
            x = x & "FlaServ    = 0 ; "
            x = x & "FlaSubTrib = 1 ; "
            x = x & "FlaNaoICMS = 0 ; "
            x = x & "CST        = '70' ; "
            x = x & "RedICMS    = " & Str(txtRedICMS.Value) & " ; "
            x = x & "RedICMSST  = " & Str(txtRedICMSST.Value) & " ; "
            x = x & "FlaTipICMS = 0 ; "
            x = x & "AliICMSCreSN = 0 ; "
            x = x & "FlaNaoTot    = 0 ; "
            x = x & "FlaNaoFat    = 0 ; "
        ElseIf cboTipoOpe.SelectedIndex = 14 Then
            x = x & "FlaImp     = 0 ; "
            x = x & "FlaDev     = 0 ; "
            x = x & "FlaSimRem  = 0 ; "
            x = x & "FlaServ    = 0 ; "
            ' For CST 90 (and CSOSN 900 further down) the substitution and no-ICMS flags come from
            ' the checkboxes instead of being fixed.
            x = x & "FlaSubTrib = " & Trim(IIf(chkICMSSub.Checked, 1, 0)) & " ; "
            x = x & "FlaNaoICMS = " & Trim(IIf(chkNaoICMS.Checked, 1, 0)) & " ; "
            x = x & "CST        = '90' ; "
            x = x & "RedICMS    = " & Str(txtRedICMS.Value) & " ; "
            x = x & "RedICMSST  = " & Str(txtRedICMSST.Value) & " ; "
            x = x & "FlaTipICMS = 2 ; "
            x = x & "AliICMSCreSN = 0 ; "
            x = x & "FlaNaoTot    = " & Str(IIf(chkFlaNaoTot.Checked, 1, 0)) & " ; "
            x = x & "FlaNaoFat    = " & Str(IIf(chkFlaNaoFat.Checked, 1, 0)) & " ; "
        ElseIf cboTipoOpe.SelectedIndex = 15 Then   '101 - CSOSN
            x = x & "FlaImp     = 0 ; "
            x = x & "FlaDev     = 0 ; "
            x = x & "FlaSimRem  = 0 ; "
            x = x & "FlaServ    = 0 ; "
            x = x & "FlaSubTrib = 0 ; "
            x = x & "FlaNaoICMS = 0 ; "
            x = x & "CST        = '101' ; "
            x = x & "RedICMS    = 0 ; "
            x = x & "RedICMSST  = 0 ; "
            x = x & "FlaTipICMS = 0 ; "
            x = x & "AliICMSCreSN  = " & Str(txtAliICMSCreSN.Value) & " ; "
            x = x & "FlaNaoTot    = 0 ; "
            x = x & "FlaNaoFat    = 0 ; "
        ElseIf cboTipoOpe.SelectedIndex = 16 Or cboTipoOpe.SelectedIndex = 17 Or cboTipoOpe.SelectedIndex = 21 Or cboTipoOpe.SelectedIndex = 22 Then      '102, 103, 300 e 400
            x = x & "FlaImp     = 0 ; "
            x = x & "FlaDev     = 0 ; "
            x = x & "FlaSimRem  = 0 ; "
            x = x & "FlaServ    = 0 ; "
            x = x & "FlaSubTrib = 0 ; "
            x = x & "FlaNaoICMS = 0 ; "
            If cboTipoOpe.SelectedIndex = 16 Then
                x = x & "CST    = '102' ; "
            ElseIf cboTipoOpe.SelectedIndex = 17 Then
                x = x & "CST    = '103' ; "
            ElseIf cboTipoOpe.SelectedIndex = 21 Then
                x = x & "CST    = '300' ; "
            ElseIf cboTipoOpe.SelectedIndex = 22 Then
                x = x & "CST    = '400' ; "
            End If
            x = x & "RedICMS    = 0 ; "
            x = x & "RedICMSST  = 0 ; "
            x = x & "FlaTipICMS = 0 ; "
            x = x & "AliICMSCreSN = 0 ; "
            If cboTipoOpe.SelectedIndex = 21 Or cboTipoOpe.SelectedIndex = 22 Then
                x = x & "FlaNaoTot    = " & Str(IIf(chkFlaNaoTot.Checked, 1, 0)) & " ; "
                x = x & "FlaNaoFat    = " & Str(IIf(chkFlaNaoFat.Checked, 1, 0)) & " ; "
            Else
                x = x & "FlaNaoTot    = 0 ; "
                x = x & "FlaNaoFat    = 0 ; "
            End If
        ElseIf cboTipoOpe.SelectedIndex = 18 Then   '201 - CSOSN
            x = x & "FlaImp     = 0 ; "
            x = x & "FlaDev     = 0 ; "
            x = x & "FlaSimRem  = 0 ; "
            x = x & "FlaServ    = 0 ; "
            x = x & "FlaSubTrib = 1 ; "
            x = x & "FlaNaoICMS = 0 ; "
            x = x & "CST        = '201' ; "
            x = x & "RedICMS    = 0 ; "
            x = x & "RedICMSST  = " & Str(txtRedICMSST.Value) & " ; "
            x = x & "FlaTipICMS =  1 ; "
            x = x & "AliICMSCreSN  = " & Str(txtAliICMSCreSN.Value) & " ; "
            x = x & "FlaNaoTot    = 0 ; "
            x = x & "FlaNaoFat    = 0 ; "
        ElseIf cboTipoOpe.SelectedIndex = 19 Then   '202 - CSOSN
            x = x & "FlaImp     = 0 ; "
            x = x & "FlaDev     = 0 ; "
            x = x & "FlaSimRem  = 0 ; "
            x = x & "FlaServ    = 0 ; "
            x = x & "FlaSubTrib = 1 ; "
            x = x & "FlaNaoICMS = 1 ; "
            x = x & "CST        = '202' ; "
            x = x & "RedICMS    = 0 ; "
            x = x & "RedICMSST  = " & Str(txtRedICMSST.Value) & " ; "
            x = x & "FlaTipICMS = 0 ; "
            x = x & "AliICMSCreSN = 0 ; "
            x = x & "FlaNaoTot    = 0 ; "
            x = x & "FlaNaoFat    = 0 ; "
        ElseIf cboTipoOpe.SelectedIndex = 20 Then   '203 - CSOSN
            x = x & "FlaImp     = 0 ; "
            x = x & "FlaDev     = 0 ; "
            x = x & "FlaSimRem  = 0 ; "
            x = x & "FlaServ    = 0 ; "
            x = x & "FlaSubTrib = 1 ; "
            x = x & "FlaNaoICMS = 1 ; "
            x = x & "CST        = '203' ; "
            x = x & "RedICMS    = 0 ; "
            x = x & "RedICMSST  = 0 ; "
            x = x & "FlaTipICMS = 0 ; "
            x = x & "AliICMSCreSN = 0 ; "
            x = x & "FlaNaoTot    = 0 ; "
            x = x & "FlaNaoFat    = 0 ; "
        ElseIf cboTipoOpe.SelectedIndex = 21 Then   '300 - CSOSN
            x = x & "FlaImp     = 0 ; "
            x = x & "FlaDev     = 0 ; "
            x = x & "FlaSimRem  = 0 ; "
            x = x & "FlaServ    = 0 ; "
            x = x & "FlaSubTrib = 0 ; "
            x = x & "FlaNaoICMS = 1 ; "
            x = x & "CST        = '300' ; "
            x = x & "RedICMS    = 0 ; "
            x = x & "RedICMSST  = 0 ; "
            x = x & "FlaTipICMS = 2 ; "
            x = x & "AliICMSCreSN = 0 ; "
            x = x & "FlaNaoTot    = " & Str(IIf(chkFlaNaoTot.Checked, 1, 0)) & " ; "
            x = x & "FlaNaoFat    = " & Str(IIf(chkFlaNaoFat.Checked, 1, 0)) & " ; "
        ElseIf cboTipoOpe.SelectedIndex = 22 Then   '400 - CSOSN
            x = x & "FlaImp     = 0 ; "
            x = x & "FlaDev     = 0 ; "
            x = x & "FlaSimRem  = 0 ; "
            x = x & "FlaServ    = 0 ; "
            x = x & "FlaSubTrib = 0 ; "
            x = x & "FlaNaoICMS = 1 ; "
            x = x & "CST        = '400' ; "
            x = x & "RedICMS    = 0 ; "
            x = x & "RedICMSST  = 0 ; "
            x = x & "FlaTipICMS = 2 ; "
            x = x & "AliICMSCreSN = 0 ; "
            x = x & "FlaNaoTot    = " & Str(IIf(chkFlaNaoTot.Checked, 1, 0)) & " ; "
            x = x & "FlaNaoFat    = " & Str(IIf(chkFlaNaoFat.Checked, 1, 0)) & " ; "
        ElseIf cboTipoOpe.SelectedIndex = 23 Then
            x = x & "FlaImp     = 0 ; "
            x = x & "FlaDev     = 0 ; "
            x = x & "FlaSimRem  = 0 ; "
            x = x & "FlaServ    = 0 ; "
            x = x & "FlaSubTrib = 0 ; "
            x = x & "FlaNaoICMS = 1 ; "
            x = x & "CST        = '500' ; "
            x = x & "RedICMS    = 0 ; "
            x = x & "RedICMSST  = 0 ; "
            x = x & "FlaTipICMS = 0 ; "
            x = x & "AliICMSCreSN = 0 ; "
            x = x & "FlaNaoTot    = 0 ; "
            x = x & "FlaNaoFat    = 0 ; "
        ElseIf cboTipoOpe.SelectedIndex = 24 Then
            x = x & "FlaImp     = 0 ; "
            x = x & "FlaDev     = 0 ; "
            x = x & "FlaSimRem  = 0 ; "
            x = x & "FlaServ    = 0 ; "
            x = x & "FlaSubTrib = " & Trim(IIf(chkICMSSub.Checked, 1, 0)) & " ; "
            x = x & "FlaNaoICMS = " & Trim(IIf(chkNaoICMS.Checked, 1, 0)) & " ; "
            x = x & "CST        = '900' ; "
            x = x & "RedICMS    = " & Str(txtRedICMS.Value) & " ; "
            x = x & "RedICMSST  = " & Str(txtRedICMSST.Value) & " ; "
            x = x & "FlaTipICMS = 2 ; "
            x = x & "AliICMSCreSN = " & Str(txtAliICMSCreSN.Value) & " ; "
            x = x & "FlaNaoTot    = " & Str(IIf(chkFlaNaoTot.Checked, 1, 0)) & " ; "
            x = x & "FlaNaoFat    = " & Str(IIf(chkFlaNaoFat.Checked, 1, 0)) & " ; "
        End If

        ' The deferral percentage is kept only for CST 51 (index 11), the one type where txtpDIf
        ' is visible. Every other type stores 0.
        If cboTipoOpe.SelectedIndex = 11 Then
            x = x & "pDif       = " & Str(txtpDIf.Value) & " ; "
        Else
            x = x & "pDif       = 0 ; "
        End If
        x = x & "FlaMovEst  = " & Str(IIf(chkFlaMovEst.Checked, 1, 0)) & " ; "

        x = x & "FlaECF     = " & Str(IIf(ChkFlaECF.Checked, 1, 0)) & " ; "

        x = x & "FlaDifAliq = " & Trim(IIf(chkDifAliq.Checked, 1, 0)) & " ; "
        x = x & "FlaDifDup  = " & Trim(IIf(chkFlaDifDup.Checked, 1, 0)) & " ; "
        x = x & "FlaICMS52  = " & Trim(IIf(chkICMS52.Checked, 1, 0)) & " ; "

        ' mnFlaOutraUF is set by mSubMostraCampos from the first digit (2 or 6). For any other
        ' code 0 is stored, even if the hidden box is still checked.
        If mnFlaOutraUF Then x = x & "FlaICMSUFDest  = " & Trim(IIf(chkICMSUFDest.Checked, 1, 0)) & " ; " Else x = x & "FlaICMSUFDest  = 0 ; "
        x = x & "FlaModoVenda   = " & Str(cboModoVenda.SelectedIndex) & " ; "

        x = x & "FlaRegTrib     = " & Str(CboRegTrib.SelectedIndex) & " ; "
        x = x & "FlaPadrao      = " & Str(IIf(chkPadrao.Checked, 1, 0)) & " ; "
        x = x & "FlaFreteIPI    = " & Str(IIf(chkFlaFreteIPI.Checked, 1, 0)) & " ; "
        x = x & "Observacao     = '" & gFunTrataAspa(txtObsNota.Text) & "' ; "
        x = x & "ObsCorNot      = '" & gFunTrataAspa(txtObsCorp.Text) & "' ; "

        ' Insert path: a code that already exists shows a message and nothing is written. If the
        ' count query cannot be opened, the INSERT is still attempted.
        If mnAddRec = -1 Then
            y = "SELECT count(*) as Conta FROM SysNatOperacao WHERE CodCfo = '" & gFunGetValor_masked(txtCodHis) & "'"
            If gSubOpenDynaset(gdbsys, y, rs, 0) Then
                If rs.Read Then
                    If gFunMostra(rs, "Conta", 0) > 0 Then
                        rs.Close()
                        MsgBox("Código já existente")
                        Exit Sub
                    Else
                        rs.Close()
                    End If
                Else
                    rs.Close()
                End If
            End If

            y = ""
            y = y & "INSERT INTO SysNatOperacao "
            y = y & "   " & gFunInsertUpdate(x, 0) & " "
            If gFunExecutaSQL(y, False, "") Then
                ' mnCodCfo keeps the saved code, which later updates use as the row key.
                mnCodCfo = gFunGetValor_masked(txtCodHis)
                mnAddRec = 0
                mnEdtRec = 0
                ' A new grid row is added and made current, so the refresh at the end writes into
                ' that row.
                If mnChamadoPelaLista Then
                    With mnFormLista.Grid1
                        .Rows.Add()
                        .CurrentCell = .Item(1, .RowCount - 1)
                    End With
                End If
            Else
                ' A failed save leaves the form open, and nothing else (defaults, per-state rows,
                ' list) is touched.
                Exit Sub
            End If

        ElseIf mnEdtRec = -1 Then
            ' When the code box is editable and its code differs from the loaded one, the new code
            ' must not already be in use before the row is renamed.
            If txtCodHis.ReadOnly = False And Trim(mnCodCfo) <> gFunGetValor_masked(txtCodHis) Then
                y = ""
                y = y & "SELECT "
                y = y & "   count(*) as Conta "
                y = y & "FROM "
                y = y & "   SysNatOperacao "
                y = y & "WHERE "
                y = y & "   CodCfo = '" & gFunGetValor_masked(txtCodHis) & "'"
                If gSubOpenDynaset(gdbsys, y, rs, 0) Then
                    If rs.Read Then
                        If gFunMostra(rs, "Conta", 0) > 0 Then
                            rs.Close()
                            MsgBox("Código já existente")
                            Exit Sub
                        Else
                            rs.Close()
                        End If
                    Else
                        rs.Close()
                    End If
                End If
            End If

            y = ""
            y = y & "UPDATE "
            y = y & "   SysNatOperacao "
            y = y & "SET "
            y = y & "   " & gFunInsertUpdate(x, 1) & " "
            y = y & "WHERE "
            ' The WHERE uses the code as loaded (mnCodCfo), so the row is still found after its
            ' code is changed. mnCodCfo takes the new code only after success.
            y = y & "   CodCfo = '" & mnCodCfo & "' "
            If gFunExecutaSQL(y, False, "") Then
                mnCodCfo = gFunGetValor_masked(txtCodHis)
                mnAddRec = 0
                mnEdtRec = 0
            Else
                Exit Sub
            End If
        End If

        ' Runs after this row is saved, so this row keeps FlaPadrao = 1 while the rest of its
        ' group is cleared. Its result is not checked.
        If vSqlPadrao <> "" Then
            gFunExecutaSQL(vSqlPadrao & "   AND CodCfo <> '" & gFunGetValor_masked(txtCodHis) & "' ", False, "")
        End If

        ' y collects one statement per grid row, and they all run as a single batch after the
        ' loop. A row with a UF saves that state's rates and notes in SysNatEst. The row without a
        ' UF sets AliICMS and AliFCP on the SysNatOperacao record itself.
        y = ""
        For I = 0 To sprCFO.RowCount - 1

            vUF = sprCFO.Item(0, I).Value
            vAliICMS = gFunVal(sprCFO.Item(2, I).Value)
            vAliICMSInt = gFunVal(sprCFO.Item(3, I).Value)
            vAliFCP = gFunVal(sprCFO.Item(4, I).Value)
            vObservacao = Trim(sprCFO.Item(6, I).Value)
            vObsCorNot = Trim(sprCFO.Item(7, I).Value)
            ' The reduction comes from the hidden column 8 that sprCFO_CellClick fills from
            ' frmTABNatUF. Notes come from columns 6 and 7.
            vRedMVA = gFunVal(sprCFO.Item(8, I).Value)

            x = ""
            x = x & "CodCfo       = '" & gFunGetValor_masked(txtCodHis) & "' ; "
            x = x & "UF           = '" & gFunTrataAspa(vUF & "") & "' ; "
            x = x & "AliICMS      = " & Str(vAliICMS) & " ; "
            x = x & "AliFCP       = " & Str(vAliFCP) & " ; "
            x = x & "AliICMSIntra = " & Str(vAliICMSInt) & " ; "
            ' Empty notes and a zero MVA reduction are stored as NULL, not as '' or 0.
            If vObservacao = "" Then
                x = x & "Observacao   = NULL ; "
            Else
                x = x & "Observacao   = '" & gFunTrataAspa(vObservacao) & "' ; "
            End If
            If vObsCorNot = "" Then
                x = x & "ObsCorNot    = NULL ; "
            Else
                x = x & "ObsCorNot    = '" & gFunTrataAspa(vObsCorNot) & "' ; "
            End If
            If vRedMVA = 0 Then
                x = x & "RedMVA        = NULL ; "
            Else
                x = x & "RedMVA        = " & Str(vRedMVA) & " ; "
            End If

            If vUF <> "" Then
                ' A state row with every rate zero and no notes or reduction deletes that state's
                ' SysNatEst row. For example, UF "SP" with all values at 0 produces a DELETE, so
                ' only states with data keep a row.
                If vAliICMS <> 0 Or vAliFCP <> 0 Or vAliICMSInt <> 0 Or vObservacao <> "" Or vObsCorNot <> "" Or vRedMVA <> 0 Then
                    ' Update-or-insert per state: the row is updated if the code/UF pair exists,
                    ' and inserted otherwise.
                    y = y & "IF EXISTS ("
                    y = y & "              SELECT "
                    y = y & "                 * "
                    y = y & "              FROM "
                    y = y & "                 SysNatEst "
                    y = y & "              WHERE "
                    y = y & "                 CodCfo = '" & gFunGetValor_masked(txtCodHis) & "' AND "
                    y = y & "                 UF = '" & gFunTrataAspa(vUF) & "' "
                    y = y & "          ) "
                    y = y & "    UPDATE "
                    y = y & "       SysNatEst "
                    y = y & "    SET "
                    y = y & "     " & gFunInsertUpdate(x, 1) & " "
                    y = y & "    WHERE "
                    y = y & "       CodCfo = '" & gFunGetValor_masked(txtCodHis) & "' AND "
                    y = y & "       UF = '" & gFunTrataAspa(vUF) & "' "
                    y = y & "ELSE "
                    y = y & "    INSERT INTO SysNatEst " & gFunInsertUpdate(x, 0) & " "
                Else
                    y = y & "    DELETE "
                    y = y & "       SysNatEst "
                    y = y & "    WHERE "
                    y = y & "       CodCfo = '" & gFunGetValor_masked(txtCodHis) & "' AND "
                    y = y & "       UF = '" & gFunTrataAspa(vUF) & "' "
                End If
            Else
                ' The leading space keeps this UPDATE separate from the end of the previous
                ' statement in the batch.
                y = y & " "
                y = y & "UPDATE "
                y = y & "   SysNatOperacao "
                y = y & "SET "
                y = y & "   AliICMS = " & Str(vAliICMS) & ", "
                y = y & "   AliFCP = " & Str(vAliFCP) & " "
                y = y & "WHERE "
                y = y & "   CodCfo = '" & gFunGetValor_masked(txtCodHis) & "' "
            End If
        Next
        ' The batch runs once for all rows. If it fails, the operation row is already saved, but
        ' the list is not refreshed and the form stays open.
        If Not gFunExecutaSQL(y, False, "") Then
            MsgBox(gsErro)
            Exit Sub
        End If


        ' The saved row is read back with the same computed columns the list shows. For example,
        ' CodCfoExt turns "510201" into "5.102-01", and a four-character "5102" into "5.10-2".
        If mnChamadoPelaLista Then
            y = ""
            y = y & "SELECT "
            y = y & "   CodCfo, "
            y = y & "   CASE "
            y = y & "      WHEN DATALENGTH (RTRIM(CodCfo)) = 6 THEN substring(CodCfo,1,1)+'.'+substring(CodCfo,2,3)+'-'+substring(CodCfo,5,2) "
            y = y & "      ELSE substring(CodCfo,1,1)+'.'+substring(CodCfo,2,2)+'-'+substring(CodCfo,4,1) "
            y = y & "   END AS CodCfoExt, "
            y = y & "   RTRIM(COALESCE(NomCfo ,'')) + '-' + RTRIM(COALESCE(ComNat , '')) AS NomNat, "
            y = y & "   AliICMS, "
            y = y & "   CST, "
            y = y & "   RedICMS, "
            y = y & "   CASE "
            y = y & "      WHEN COALESCE(FlaModoVenda,0)=2 THEN 'Industria'"
            y = y & "      WHEN COALESCE(FlaModoVenda,0)=1 THEN 'Revenda'"
            y = y & "      ELSE 'Consumidor'"
            y = y & "   END AS ModoCons, "
            y = y & "   CASE "
            y = y & "      WHEN COALESCE(FlaRegTrib,0)=0 THEN 'Normal'"
            y = y & "      WHEN COALESCE(FlaRegTrib,0)=1 THEN 'Não Contribuinte'"
            y = y & "      WHEN COALESCE(FlaRegTrib,0)=2 THEN 'Zona Franca'"
            y = y & "      WHEN COALESCE(FlaRegTrib,0)=3 THEN 'Simples Nacional'"
            y = y & "   END AS ModoRegime, "
            y = y & "   CASE "
            y = y & "      WHEN COALESCE(FlaPadrao,0)=1 THEN 'Padrão'"
            y = y & "      ELSE ''"
            y = y & "   END AS FlaPadrao "
            y = y & "FROM "
            y = y & "   SysNatOperacao "
            y = y & "WHERE "
            y = y & "   CodCfo = '" & gFunGetValor_masked(txtCodHis) & "'"
            If gSubOpenDynaset(gdbsys, y, rs, 0) Then
                If rs.Read Then
                    With mnFormLista.Grid1
                        ' The row of the first selected cell: the row just added on an insert, or
                        ' the row the form was opened from on an edit.
                        Dim prow As Integer = mnFormLista.Grid1.SelectedCells(0).RowIndex
                        .Item(0, prow).Value = gFunMostra(rs, "CodCfo", "")
                        .Item(1, prow).Value = gFunMostra(rs, "CodCfoExt", "")
                        .Item(2, prow).Value = gFunMostra(rs, "NomNat", "")
                        .Item(3, prow).Value = Format(gFunMostra(rs, "AliICMS", 0), "0.00")
                        .Item(4, prow).Value = gFunMostra(rs, "CST", "")
                        .Item(5, prow).Value = Format(gFunMostra(rs, "RedICMS", 0), "0.00")
                        .Item(6, prow).Value = gFunMostra(rs, "ModoCons", "")
                        .Item(7, prow).Value = gFunMostra(rs, "ModoRegime", "")
                        .Item(8, prow).Value = gFunMostra(rs, "FlaPadrao", "")
                    End With
                End If
                rs.Close()
            Else
                ' If the query cannot be opened, only the key, the code and the description are
                ' written into the row.
                With mnFormLista.Grid1
                    .Item(0, .SelectedCells(0).RowIndex).Value = mnCodCfo
                    .Item(1, .SelectedCells(0).RowIndex).Value = txtCodHis.Text
                    .Item(2, .SelectedCells(0).RowIndex).Value = txtDesHis.Text & " - " & txtComNat.Text
                End With
            End If
        End If

        ' 0 tells the caller the record was saved. Cancel sets -1.
        mnCancel = 0

        ' If the sales note form is loaded and in edit mode, it is asked to redo its items for
        ' this code, so its lines pick up the saved settings.
        If gFunIsLoad("frmMATCadNotaVenda") Then
            If frmMatCadNotaVenda.mHabEdi Then
                frmMatCadNotaVenda.CFO_mFunRefazItens(1, 0, gFunGetValor_masked(txtCodHis))
            End If

        End If

        Me.Close()

    End Sub

End Class
