''' <summary>
''' Réception d'une sonde sur la dernière heure : l'heure est découpée en créneaux consécutifs de
''' UpdateInterval secondes, pleins là où une mesure est arrivée et vides sinon, pour que les trous
''' se voient.
''' </summary>
Public Class UserControl_Sensor
    Inherits System.Windows.Forms.UserControl

    Private dbUpdateInterval As Double = 0
    Private oValeurHeureArray() As ValeurHeure = New ValeurHeure() {}

    Public Sub New()
        Me.DoubleBuffered = True
        Me.BackColor = Color.White
    End Sub

#Region " Propriétés "

    ''' <summary>
    ''' Intervalle de mise à jour de la sonde, en secondes.
    ''' </summary>
    Public Property UpdateInterval() As Double
        Get
            Return dbUpdateInterval
        End Get
        Set(ByVal Value As Double)
            dbUpdateInterval = Value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Mesures reçues de la sonde, les plus anciennes en premier.
    ''' </summary>
    Public Property ValeurHeureArray() As ValeurHeure()
        Get
            Return oValeurHeureArray
        End Get
        Set(ByVal Value As ValeurHeure())
            oValeurHeureArray = Value
            Me.Invalidate()
        End Set
    End Property

#End Region

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

        If dbUpdateInterval <= 0 Then
            e.Graphics.DrawString("Intervalle de mise à jour inconnu", Me.Font, Brushes.Black, 4, 4)
            Return
        End If

        ' Créneaux de la dernière heure, le plus ancien à gauche, le dernier finissant maintenant
        Dim iSlots As Integer = CInt(Math.Ceiling(3600 / dbUpdateInterval))
        Dim bFilled(iSlots - 1) As Boolean
        Dim oNow As Date = Now
        Dim i As Integer

        For Each o As ValeurHeure In oValeurHeureArray
            i = iSlots - 1 - CInt(Int((oNow - o.Heure).TotalSeconds / dbUpdateInterval))
            If i >= 0 AndAlso i < iSlots Then bFilled(i) = True
        Next

        e.Graphics.DrawString("Dernière heure : " & bFilled.Count(Function(b) b) & " créneaux reçus sur " & iSlots & " de " & Format(dbUpdateInterval, "0.#") & " s", Me.Font, Brushes.Black, 4, 4)

        ' Empty slots first, then the filled ones over them, so that a filled slot narrower than a
        ' pixel still shows.
        Dim dbWidth As Double = (Me.ClientSize.Width - 8) / iSlots
        For Each bPass As Boolean In New Boolean() {False, True}
            For i = 0 To iSlots - 1
                If bFilled(i) = bPass Then
                    e.Graphics.FillRectangle(If(bPass, Brushes.SeaGreen, Brushes.Gainsboro), 4 + CInt(i * dbWidth), 24, _
                                             Math.Max(1, CInt((i + 1) * dbWidth) - CInt(i * dbWidth) - 1), Me.ClientSize.Height - 28)
                End If
            Next
        Next
    End Sub

End Class
