''' <summary>
''' Shows a reusable custom message box whose look and behavior depend on the MsgBoxStyle passed to
''' showMsgBox. Each style sets the caption, icon, padding, height, visible buttons and the yellow
''' or blue background painter. The layout is rebuilt only when the style differs from vLastStilo.
''' OkCancel, OkOnly and YesNo block the caller through ShowDialog until a button hides the form.
''' Other styles show the form and return at once. The OK and Cancel handlers record the answer in
''' ValTF and Cancel, and dragging pnlMain moves the window.
''' </summary>
Public Class FrmMsgBox

    ''' <summary>
    ''' Drag state for moving the form by pnlMain. mousex and mousey hold the cursor's offset from
    ''' the form's top-left corner, captured on mouse down.
    ''' </summary>
    Dim drag As Boolean
    Dim mousex As Integer
    Dim mousey As Integer
    ''' <summary>
    ''' Reset to False by showMsgBox before each display and set True only by the OK button, so any
    ''' other way of closing reads as False.
    ''' </summary>
    Public ValTF As Boolean
    ''' <summary>
    ''' Set True by the Cancel button and not reset anywhere in this form.
    ''' </summary>
    Public Cancel As Boolean = False
    ''' <summary>
    ''' Holds the style whose layout is currently applied. -1 is no named MsgBoxStyle, so the first
    ''' call always runs the layout block.
    ''' </summary>
    Public vLastStilo As MsgBoxStyle = -1

    Public Sub showMsgBox(ByVal ShowTxt As String, ByVal ShowBarra As String, ByVal vStilo As MsgBoxStyle, Optional ByVal vDummy As Boolean = False)
        Dim vModal As Boolean = False


        ' The layout is applied only on a style change, so repeated calls with the same style skip
        ' straight to setting the text.
        If Not vLastStilo = vStilo Then
            ' Both painters are detached first so only one ever stays attached to FundoMsg.Paint.
            ' Removing a handler that is not attached does nothing.
            RemoveHandler FundoMsg.Paint, AddressOf FundoMsg_azul
            RemoveHandler FundoMsg.Paint, AddressOf FundoMsg_amarelo
            If vStilo = MsgBoxStyle.Information Then
                AddHandler FundoMsg.Paint, AddressOf FundoMsg_azul
                lblBarra.Text = "Aviso"
                picIco.Visible = False
                LblMsgBox.Padding = New Padding(3, 3, 3, 3)
                Me.Height = 126
                BtnCancel.Visible = False
                BtnOk.Visible = False

            ElseIf vStilo = MsgBoxStyle.OkCancel Then
                AddHandler FundoMsg.Paint, AddressOf FundoMsg_amarelo
                lblBarra.Text = "Atenção"
                picIco.Image = My.Resources.ico_info_32
                picIco.Visible = True
                LblMsgBox.Padding = New Padding(40, 3, 3, 3)
                Me.Height = 191
                BtnCancel.Visible = True
                BtnOk.Visible = True
                BtnCancel.Image = My.Resources.cmd_cancel_48
                BtnOk.Image = My.Resources.cmd_ok_48

            ElseIf vStilo = MsgBoxStyle.OkOnly Then
                AddHandler FundoMsg.Paint, AddressOf FundoMsg_amarelo
                lblBarra.Text = "Aviso"
                picIco.Image = My.Resources.ico_info_32
                picIco.Visible = True
                LblMsgBox.Padding = New Padding(40, 3, 3, 3)
                Me.Height = 191
                BtnCancel.Visible = False
                BtnOk.Visible = True
                BtnOk.Image = My.Resources.cmd_ok_48

            ElseIf vStilo = MsgBoxStyle.YesNo Then
                AddHandler FundoMsg.Paint, AddressOf FundoMsg_amarelo
                lblBarra.Text = "Confirma?"
                picIco.Image = My.Resources.ico_info_32
                picIco.Visible = True
                LblMsgBox.Padding = New Padding(40, 3, 3, 3)
                Me.Height = 191
                BtnCancel.Visible = True
                BtnOk.Visible = True
                BtnCancel.Image = My.Resources.cmd_cancel_48
                BtnOk.Image = My.Resources.cmd_ok_48

            ElseIf vStilo = MsgBoxStyle.RetryCancel Then
                AddHandler FundoMsg.Paint, AddressOf FundoMsg_azul
                lblBarra.Text = "Aviso"
                picIco.Visible = False
                LblMsgBox.Padding = New Padding(3, 3, 3, 3)
                Me.Height = 126
                BtnCancel.Visible = True
                BtnOk.Visible = False
                BtnCancel.Image = My.Resources.cmd_cancel_48_2

            End If

            ' Places the two buttons side by side, meeting at the panel's center. For example,
            ' with a width of 400 and buttons of 80, OK goes at 120 and Cancel at 200.
            If vStilo = MsgBoxStyle.OkCancel Then
                BtnOk.Left = FundoMsg.Width / 2 - BtnOk.Width
                BtnCancel.Left = BtnOk.Left + BtnOk.Width

            ElseIf vStilo = MsgBoxStyle.OkOnly Then
                ' Centers the single button: with a width of 400 and a button of 80, Left becomes
                ' 200 - 40 = 160.
                BtnOk.Left = (FundoMsg.Width / 2) - (BtnOk.Width / 2)

            ElseIf vStilo = MsgBoxStyle.YesNo Then
                BtnOk.Left = FundoMsg.Width / 2 - BtnOk.Width
                BtnCancel.Left = BtnOk.Left + BtnOk.Width

            ElseIf vStilo = MsgBoxStyle.RetryCancel Then
                BtnCancel.Left = (FundoMsg.Width / 2) - (BtnCancel.Width / 2)

            End If

            vLastStilo = vStilo

        End If

        ' Any style outside these five keeps vModal False and is shown non-modally. Its layout
        ' stays as before, yet vLastStilo is still updated.
        If vStilo = MsgBoxStyle.Information Then
            vModal = False
        ElseIf vStilo = MsgBoxStyle.OkCancel Then
            vModal = True
        ElseIf vStilo = MsgBoxStyle.OkOnly Then
            vModal = True
        ElseIf vStilo = MsgBoxStyle.YesNo Then
            vModal = True
        ElseIf vStilo = MsgBoxStyle.RetryCancel Then
            vModal = False
        End If

        ' A custom caption overrides the style's caption. Resetting vLastStilo forces the next
        ' call to rebuild the layout and restore the default caption.
        If Not ShowBarra = "" Then
            lblBarra.Text = ShowBarra
            vLastStilo = -1
        End If

        LblMsgBox.Text = ShowTxt
        ValTF = False

        If vModal Then
            ' ShowDialog on a form that is already visible raises an error, so a box left open by
            ' a non-modal call is hidden first.
            If gFunIsShow("FrmMsgBox") Then Me.Hide()
            Me.ShowDialog()
        Else
            ' Non-modal boxes return immediately. Refresh plus DoEvents makes the text paint now,
            ' even if the caller then keeps the UI thread busy.
            If Not gFunIsShow("FrmMsgBox") Then Me.Show()
            Me.Refresh()
            Application.DoEvents()
        End If
    End Sub

    Private Sub BtnCancel_Click() Handles BtnCancel.Click
        Cancel = True
        ValTF = False
        Me.Hide()
    End Sub

    Private Sub BtnOk_Click() Handles BtnOk.Click
        ValTF = True
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Example: with Left at 100 and the cursor at X 130, mousex becomes 30. Moving the cursor to
    ''' 200 then sets Left to 170, so the form follows the pointer without jumping.
    ''' </summary>
    Private Sub pnlMain_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlMain.MouseDown
        drag = True
        mousex = Cursor.Position.X - Me.Left
        mousey = Cursor.Position.Y - Me.Top
    End Sub

    Private Sub pnlMain_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlMain.MouseMove
        If drag Then
            Me.Top = Cursor.Position.Y - mousey
            Me.Left = Cursor.Position.X - mousex
        End If
    End Sub


    Private Sub pnlMain_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlMain.MouseUp
        drag = False
    End Sub

    Private Sub pnlMain_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlMain.Paint
        Dim c As Control = CType(sender, Control)
        Dim r As Rectangle = New Rectangle(0, 0, c.Width, c.Height)
        ' Paints the title panel with a dark-to-lighter blue diagonal gradient. The brush is
        ' disposed after each paint.
        Dim b As Brush = New Drawing2D.LinearGradientBrush(r, Color.FromArgb(0, 17, 66), Color.FromArgb(0, 44, 174), Drawing2D.LinearGradientMode.ForwardDiagonal)
        e.Graphics.FillRectangle(b, r)
        b.Dispose()
    End Sub

    Private Sub FundoMsg_azul(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim c As Control = CType(sender, Control)
        Dim r As Rectangle = New Rectangle(0, 0, c.Width, c.Height)
        Dim b As Brush = New Drawing2D.LinearGradientBrush(r, Color.FromArgb(255, 255, 255), Color.FromArgb(220, 228, 237), Drawing2D.LinearGradientMode.ForwardDiagonal)
        e.Graphics.FillRectangle(b, r)
        b.Dispose()
    End Sub

    Private Sub FundoMsg_amarelo(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim c As Control = CType(sender, Control)
        Dim r As Rectangle = New Rectangle(0, 0, c.Width, c.Height)
        Dim b As Brush = New Drawing2D.LinearGradientBrush(r, Color.FromArgb(255, 255, 234), Color.FromArgb(255, 255, 138), Drawing2D.LinearGradientMode.ForwardDiagonal)
        e.Graphics.FillRectangle(b, r)
        b.Dispose()
    End Sub

    Private Sub BtnCancel_Click(sender As System.Object, e As System.EventArgs) Handles BtnCancel.Click

    End Sub

    Private Sub BtnOk_Click(sender As System.Object, e As System.EventArgs) Handles BtnOk.Click

    End Sub

    ''' <summary>
    ''' Forces an immediate repaint whenever the form gains focus.
    ''' </summary>
    Private Sub FrmMsgBox_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
        Me.Refresh()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Loads a default icon before any style has been applied.
    ''' </summary>
    Private Sub FrmMsgBox_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        picIco.Image = My.Resources.ico_info_32
    End Sub


End Class
