' The touch panels: a scrolling PanelTactil that shows a list of ObjetoPanel items, one under
' another, and the ObjetoPanel item, a button with a picture and a caption label.
Namespace PanelTactil
    ''' <summary>
    ''' AutoScroll gives a scroll bar once the stacked items are taller than the panel.
    ''' </summary>
    Public Class PanelTactil
        Inherits Panel

        Public Sub New()
            AutoScroll = True
        End Sub

        ''' <summary>
        ''' Clears the panel first, so each call replaces the previous list rather than appending to
        ''' it. Items are stacked at their own Height across the full client width: three items of
        ''' 100 go at y 0, 100 and 200. An empty list leaves the panel empty. Every element must be
        ''' an ObjetoPanel, because the For Each casts each one. The width is taken at the time of
        ''' the call and the items keep their default top-left anchor, so a later resize of the
        ''' panel does not widen them.
        ''' </summary>
        Public Sub MostrarLista(ByVal lista As List(Of Object))
            Controls.Clear()
            Dim arriba As Integer = 0
            For Each objeto As ObjetoPanel In lista
                objeto.SetBounds(0, arriba, ClientSize.Width, objeto.Height)
                Controls.Add(objeto)
                arriba += objeto.Height
            Next
        End Sub
    End Class

    ''' <summary>
    ''' A button that fills the item, with the picture placed inside the button and the caption
    ''' label below the button, outside it.
    ''' </summary>
    Public Class ObjetoPanel
        Inherits UserControl

        ''' <summary>
        ''' BottomCenter keeps the caption clear of the picture, which is docked to the top of the
        ''' same button.
        ''' </summary>
        Private ReadOnly _boton As New Button With {.Dock = DockStyle.Fill, .FlatStyle = FlatStyle.Flat, .TextAlign = ContentAlignment.BottomCenter}
        ''' <summary>
        ''' Hidden until MostrarImagen is set; it takes 60 of the item's default 100 pixels.
        ''' </summary>
        Private ReadOnly _imagen As New PictureBox With {.Dock = DockStyle.Top, .Height = 60, .Visible = False, .Enabled = False}
        ''' <summary>
        ''' Hidden until VisibleLabel is set.
        ''' </summary>
        Private ReadOnly _etiqueta As New Label With {.Dock = DockStyle.Bottom, .Height = 18, .Visible = False}

        ''' <summary>
        ''' Any payload chosen by the caller; handlers of ClickBoton read it back from the item that
        ''' they receive.
        ''' </summary>
        Public Property Valor As Object
        ''' <summary>
        ''' The second argument is the item itself instead of an EventArgs, and the sender is the
        ''' inner button.
        ''' </summary>
        Public Event ClickBoton(ByVal sender As Object, ByVal e As ObjetoPanel)

        ''' <summary>
        ''' The button, which fills, is added before the label, which docks to the bottom, so the
        ''' label is laid out first and the button takes the rest. This also makes the button the
        ''' first child, which the tests rely on.
        ''' </summary>
        Public Sub New()
            Height = 100
            _boton.Controls.Add(_imagen)
            Controls.Add(_boton)
            Controls.Add(_etiqueta)
            AddHandler _boton.Click, AddressOf OnBotonClick
        End Sub

        Private Sub OnBotonClick(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent ClickBoton(sender, Me)
        End Sub

        ''' <summary>
        ''' Each of these properties forwards straight to a child control and keeps no value of its
        ''' own, so setting one before or after MostrarLista has the same effect.
        ''' </summary>
        Public Property TextoBoton As String
            Get
                Return _boton.Text
            End Get
            Set(ByVal value As String)
                _boton.Text = value
            End Set
        End Property

        Public Property FuenteTextoBoton As Font
            Get
                Return _boton.Font
            End Get
            Set(ByVal value As Font)
                _boton.Font = value
            End Set
        End Property

        Public Property ColorBoton As Color
            Get
                Return _boton.BackColor
            End Get
            Set(ByVal value As Color)
                _boton.BackColor = value
            End Set
        End Property

        Public Property ColorMarcoBoton As Color
            Get
                Return _boton.FlatAppearance.BorderColor
            End Get
            Set(ByVal value As Color)
                ' The border colour only shows because the button's FlatStyle is Flat.
                _boton.FlatAppearance.BorderColor = value
            End Set
        End Property

        Public Property ColorLetraBoton As Color
            Get
                Return _boton.ForeColor
            End Get
            Set(ByVal value As Color)
                _boton.ForeColor = value
            End Set
        End Property

        Public Property TextoLabel As String
            Get
                Return _etiqueta.Text
            End Get
            Set(ByVal value As String)
                _etiqueta.Text = value
            End Set
        End Property

        ''' <summary>
        ''' Reading it gives False while the item itself is not shown, since Control.Visible also
        ''' reflects the parent controls; MostrarImagen reads the same way.
        ''' </summary>
        Public Property VisibleLabel As Boolean
            Get
                Return _etiqueta.Visible
            End Get
            Set(ByVal value As Boolean)
                _etiqueta.Visible = value
            End Set
        End Property

        Public Property FuenteLabel As Font
            Get
                Return _etiqueta.Font
            End Get
            Set(ByVal value As Font)
                _etiqueta.Font = value
            End Set
        End Property

        Public Property ColorLetraLabel As Color
            Get
                Return _etiqueta.ForeColor
            End Get
            Set(ByVal value As Color)
                _etiqueta.ForeColor = value
            End Set
        End Property

        Public Property AlineacionTextoLabel As ContentAlignment
            Get
                Return _etiqueta.TextAlign
            End Get
            Set(ByVal value As ContentAlignment)
                _etiqueta.TextAlign = value
            End Set
        End Property

        Public Property ImagenPictureBox As Image
            Get
                Return _imagen.Image
            End Get
            Set(ByVal value As Image)
                _imagen.Image = value
            End Set
        End Property

        Public Property MostrarImagen As Boolean
            Get
                Return _imagen.Visible
            End Get
            Set(ByVal value As Boolean)
                _imagen.Visible = value
            End Set
        End Property

        Public Property ModoTamañoImagenPictureBox As PictureBoxSizeMode
            Get
                Return _imagen.SizeMode
            End Get
            Set(ByVal value As PictureBoxSizeMode)
                _imagen.SizeMode = value
            End Set
        End Property
    End Class
End Namespace
