''' <summary>
''' Shows a borderless 680×420 splash screen that fades in, animates drifting particles over a
''' custom-painted background, and fills a timed progress bar before closing itself. Three timers
''' chain the sequence. tmrFade raises Opacity to full, then starts tmrLoad and tmrParticle. tmrLoad
''' advances _progress, updates the fill panel and the status text from a fixed list, and at 100
''' stops both timers and closes the form. DrawBackground draws all the background art, the
''' particles and the progress glow, and it also moves the particles on every paint, so particle
''' speed follows how often the form repaints.
''' </summary>
Public Class frmSplash

    Private tmrFade As Timer
    Private tmrLoad As Timer
    Private tmrParticle As Timer
    Private pbLogo As PictureBox
    Private lblAppName As Label
    Private lblTagline As Label
    Private lblStatus As Label
    Private lblVersion As Label
    Private lblCompany As Label
    Private pnlProgress As Panel
    Private pnlProgressFill As Panel

    ''' <summary>
    ''' _fadeAlpha is the opacity in percent (0–100). _progress is the percent complete (0–100),
    ''' read by both UpdateProgress and the paint handler.
    ''' </summary>
    Private _fadeAlpha As Integer = 0
    Private _progress As Integer = 0
    Private _particles As New List(Of Particle)
    Private _rnd As New Random()
    ''' <summary>
    ''' Six messages; UpdateProgress maps progress onto indexes 0 to 5.
    ''' </summary>
    Private _statusMessages() As String =
        {"Initializing database...", "Loading system settings...",
         "Connecting to weighbridge...", "Configuring serial port...",
         "Loading company data...", "Starting WeighDATA..."}
    Private _statusIndex As Integer = 0

    ''' <summary>
    ''' A value type, so changing a copy taken from the list doesn't change the stored entry;
    ''' UpdateParticles rebuilds the whole list for that reason.
    ''' </summary>
    Private Structure Particle
        Dim X, Y As Single
        Dim SpeedY As Single
        Dim SpeedX As Single
        Dim Size As Single
        Dim Alpha As Integer
        Dim FadeSpeed As Integer
    End Structure

    Public Sub New()
        InitializeComponent()
        SetupUI()
        GenerateParticles()
    End Sub

    Private Sub SetupUI()
        Text = "WeighDATA"
        Size = New Size(680, 420)
        ' Min and max equal the size and there is no border, so the client area stays exactly
        ' 680×420, the extent every hard-coded drawing coordinate assumes.
        MinimumSize = New Size(680, 420)
        MaximumSize = New Size(680, 420)
        StartPosition = FormStartPosition.CenterScreen
        FormBorderStyle = FormBorderStyle.None
        BackColor = Color.FromArgb(8, 15, 35)
        ' The form starts fully transparent; FadeIn raises this in 5-percent steps.
        Opacity = 0.0
        ' Double buffering avoids flicker, since the whole background is repainted every time the
        ' particle timer fires.
        DoubleBuffered = True
        AddHandler Paint, AddressOf DrawBackground

        ' ── Logo ──────────────────────────────────────────────────────────
        pbLogo = New PictureBox With {
            .Size = New Size(350, 180),
            .Location = New Point(160, 25),
            .BackColor = Color.Transparent,
            .SizeMode = PictureBoxSizeMode.Zoom
        }
        ' If the Logo resource can't be loaded, the exception is discarded and the picture box
        ' stays empty.
        Try : pbLogo.Image = My.Resources.Logo : Catch : End Try
        Controls.Add(pbLogo)

        ' ── Tagline ───────────────────────────────────────────────────────
        lblTagline = New Label With {
            .Text = "Advanced Weighbridge Management System",
            .Font = New Font("Segoe UI", 10, FontStyle.Regular),
            .ForeColor = Color.FromArgb(100, 150, 220),
            .BackColor = Color.Transparent,
            .AutoSize = True
        }
        ' Centers the label horizontally from its preferred width with integer division; a
        ' 300-pixel-wide label lands at x = 190.
        lblTagline.Location = New Point((680 - lblTagline.PreferredWidth) \ 2, 200)
        Controls.Add(lblTagline)

        ' ── Progress Bar ──────────────────────────────────────────────────
        pnlProgress = New Panel With {
            .Location = New Point(120, 298),
            .Size = New Size(440, 4),
            .BackColor = Color.FromArgb(25, 45, 90)
        }
        Controls.Add(pnlProgress)

        pnlProgressFill = New Panel With {
            .Location = New Point(0, 0),
            .Size = New Size(0, 4),
            .BackColor = Color.FromArgb(26, 100, 255)
        }
        ' The fill is a child of the track, so its location is relative to it, and its width grows
        ' from 0 to the track's 440 pixels.
        pnlProgress.Controls.Add(pnlProgressFill)

        ' ── Status Label ─────────────────────────────────────────────────
        lblStatus = New Label With {
            .Text = "Initializing...",
            .Font = New Font("Segoe UI", 8.5, FontStyle.Regular),
            .ForeColor = Color.FromArgb(80, 120, 180),
            .BackColor = Color.Transparent,
            .AutoSize = True
        }
        lblStatus.Location = New Point(120, 312)
        Controls.Add(lblStatus)

        ' ── Version — Left bottom ─────────────────────────────────────────
        lblVersion = New Label With {
            .Text = "v2.0",
            .Font = New Font("Segoe UI", 8, FontStyle.Bold),
            .ForeColor = Color.FromArgb(40, 70, 130),
            .BackColor = Color.Transparent,
            .AutoSize = True,
            .Location = New Point(120, 378)
        }
        Controls.Add(lblVersion)

        ' ── Company — Center bottom ───────────────────────────────────────
        lblCompany = New Label With {
            .Text = "© 2026 Northwind Labs  |  +91 00000 00000  |  info@vendor.example",
            .Font = New Font("Segoe UI", 8, FontStyle.Regular),
            .ForeColor = Color.FromArgb(40, 65, 110),
            .BackColor = Color.Transparent,
            .AutoSize = True
        }
        lblCompany.Location = New Point((680 - lblCompany.PreferredWidth) \ 2, 378)
        Controls.Add(lblCompany)

        ' ── Timers ────────────────────────────────────────────────────────
        tmrFade = New Timer With {.Interval = 15}
        AddHandler tmrFade.Tick, AddressOf FadeIn
        ' Only the fade timer starts here; FadeIn starts the other two once the form is fully
        ' opaque.
        tmrFade.Start()

        tmrLoad = New Timer With {.Interval = 80}
        AddHandler tmrLoad.Tick, AddressOf UpdateProgress

        tmrParticle = New Timer With {.Interval = 50}
        ' This only requests a repaint; the particles actually move inside DrawBackground.
        AddHandler tmrParticle.Tick, Sub(s, ev) Invalidate()
    End Sub

    Private Sub GenerateParticles()
        ' 0 To 30 creates 31 particles. SpeedY falls in (-0.8, -0.2], so every particle drifts
        ' upward; SpeedX falls in [-0.2, 0.2). Size is 1–3 and FadeSpeed is 1 or 2, because
        ' Random.Next excludes its upper bound.
        For i = 0 To 30
            _particles.Add(New Particle() With {
                .X = _rnd.Next(0, 680),
                .Y = _rnd.Next(0, 420),
                .SpeedY = -(CSng(_rnd.NextDouble() * 0.6 + 0.2)),
                .SpeedX = CSng((_rnd.NextDouble() - 0.5) * 0.4),
                .Size = _rnd.Next(1, 4),
                .Alpha = _rnd.Next(20, 80),
                .FadeSpeed = _rnd.Next(1, 3)
            })
        Next
    End Sub

    Private Sub UpdateParticles()
        Dim nextParticles As New List(Of Particle)
        For Each p In _particles
            Dim np = p
            np.Y += p.SpeedY
            np.X += p.SpeedX
            np.Alpha -= p.FadeSpeed
            ' A particle respawns once it fades out or rises past the top; for example, alpha 40
            ' with FadeSpeed 2 lasts 20 updates. Respawns start on the bottom edge with a brighter
            ' alpha of 40–99.
            If np.Alpha <= 0 OrElse np.Y < 0 Then
                np = New Particle() With {
                    .X = _rnd.Next(0, 680),
                    .Y = 420,
                    .SpeedY = -(CSng(_rnd.NextDouble() * 0.6 + 0.2)),
                    .SpeedX = CSng((_rnd.NextDouble() - 0.5) * 0.4),
                    .Size = _rnd.Next(1, 4),
                    .Alpha = _rnd.Next(40, 100),
                    .FadeSpeed = _rnd.Next(1, 3)
                }
            End If
            nextParticles.Add(np)
        Next
        ' The freshly built list replaces the old one, because edits to the structure copies would
        ' otherwise be lost.
        _particles = nextParticles
    End Sub

    Private Sub DrawBackground(sender As Object, e As PaintEventArgs)
        Dim g = e.Graphics
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        ' ── Dark gradient background ──────────────────────────────────────
        Using bgBrush = New Drawing2D.LinearGradientBrush(
            New Rectangle(0, 0, 680, 420),
            Color.FromArgb(5, 10, 28),
            Color.FromArgb(12, 22, 55),
            Drawing2D.LinearGradientMode.ForwardDiagonal)
            g.FillRectangle(bgBrush, 0, 0, 680, 420)
        End Using

        ' ── Radial glow — center ──────────────────────────────────────────
        Using glowBrush = New Drawing2D.PathGradientBrush(
            {New Point(340, 210), New Point(0, 0), New Point(680, 0), New Point(680, 420), New Point(0, 420)})
            glowBrush.CenterColor = Color.FromArgb(18, 26, 100, 200)
            ' SurroundColors needs one entry per path point, five here, so the centre colour fades
            ' to transparent toward every point.
            glowBrush.SurroundColors = {Color.Transparent, Color.Transparent, Color.Transparent, Color.Transparent, Color.Transparent}
            g.FillRectangle(glowBrush, 0, 0, 680, 420)
        End Using

        ' ── Decorative rings ──────────────────────────────────────────────
        Using linePen = New Pen(Color.FromArgb(12, 60, 140, 255), 1)
            g.DrawEllipse(linePen, -80, 80, 300, 300)
            g.DrawEllipse(linePen, 460, -50, 280, 280)
            g.DrawEllipse(linePen, 200, 180, 400, 400)
        End Using

        ' ── Subtle inner rings ────────────────────────────────────────────
        Using gridPen = New Pen(Color.FromArgb(8, 100, 180, 255), 1)
            g.DrawEllipse(gridPen, -40, 120, 200, 200)
            g.DrawEllipse(gridPen, 500, 20, 180, 180)
        End Using

        ' ── Top accent bar ────────────────────────────────────────────────
        Using topBar = New Drawing2D.LinearGradientBrush(
            New Rectangle(0, 0, 680, 3),
            Color.FromArgb(26, 100, 255),
            Color.FromArgb(80, 160, 255),
            Drawing2D.LinearGradientMode.Horizontal)
            g.FillRectangle(topBar, 0, 0, 680, 3)
        End Using

        ' ── Bottom accent bar ─────────────────────────────────────────────
        Using botBar = New Drawing2D.LinearGradientBrush(
            New Rectangle(0, 417, 680, 3),
            Color.FromArgb(10, 40, 100),
            Color.FromArgb(26, 100, 255),
            Drawing2D.LinearGradientMode.Horizontal)
            g.FillRectangle(botBar, 0, 417, 680, 3)
        End Using

        ' ── Divider line ──────────────────────────────────────────────────
        Using divPen = New Pen(Color.FromArgb(20, 60, 130), 1)
            g.DrawLine(divPen, 120, 235, 560, 235)
        End Using

        ' ── Center dot on divider ─────────────────────────────────────────
        Using dotBrush = New SolidBrush(Color.FromArgb(26, 100, 255))
            g.FillEllipse(dotBrush, 335, 231, 10, 10)
        End Using

        ' ── Particles ─────────────────────────────────────────────────────
        UpdateParticles()
        For Each p In _particles
            Using pb = New SolidBrush(Color.FromArgb(p.Alpha, 60, 120, 220))
                g.FillEllipse(pb, p.X, p.Y, p.Size, p.Size)
            End Using
        Next

        ' ── Progress glow ─────────────────────────────────────────────────
        If _progress > 0 Then
            ' Uses the same width formula as the fill panel so the glow tracks it; the brush
            ' rectangle is one pixel wider so it never has zero width.
            Dim pw = CInt(440 * _progress / 100.0)
            Using glowBrush = New Drawing2D.LinearGradientBrush(
                New Rectangle(120, 295, pw + 1, 10),
                Color.FromArgb(30, 26, 100, 255),
                Color.Transparent,
                Drawing2D.LinearGradientMode.Vertical)
                g.FillRectangle(glowBrush, 120, 298, pw, 8)
            End Using
        End If
    End Sub

    Private Sub FadeIn(sender As Object, e As EventArgs)
        ' Each 15 ms tick adds 5, so full opacity arrives after 20 ticks, about 0.3 s; only then
        ' do the loading and particle timers start.
        _fadeAlpha += 5
        If _fadeAlpha >= 100 Then
            _fadeAlpha = 100
            tmrFade.Stop()
            tmrLoad.Start()
            tmrParticle.Start()
        End If
        Opacity = _fadeAlpha / 100.0
    End Sub

    ''' <summary>
    ''' Declared Async Sub so it can pause before closing without blocking the UI thread.
    ''' </summary>
    Private Async Sub UpdateProgress(sender As Object, e As EventArgs)
        ' Adding 2 per 80 ms tick takes 50 ticks, about 4 s, to reach 100; at 50 the fill is 220
        ' pixels wide.
        _progress += 2
        pnlProgressFill.Width = CInt(440 * _progress / 100.0)

        Dim t = _progress / 100.0
        ' The colour shifts from (26,100,255) at 0 to (46,155,255) at 100.
        Dim r = CInt(26 + t * 20)
        Dim gr = CInt(100 + t * 55)
        pnlProgressFill.BackColor = Color.FromArgb(r, gr, 255)

        ' Scales progress onto indexes 0–5 with CInt rounding; at 40 the value is 2.0, so the
        ' third message shows. Because _statusIndex starts at 0, the label keeps its initial text
        ' until the rounded index reaches 1.
        Dim newIdx = CInt(_progress / 100.0 * (_statusMessages.Length - 1))
        If newIdx <> _statusIndex AndAlso newIdx < _statusMessages.Length Then
            _statusIndex = newIdx
            lblStatus.Text = _statusMessages(newIdx)
        End If

        Invalidate()

        ' Both timers stop before the await so no further tick re-enters this method during the
        ' 300 ms pause; the await resumes on the UI thread, where Close runs.
        If _progress >= 100 Then
            tmrLoad.Stop()
            tmrParticle.Stop()
            lblStatus.Text = "Ready!"
            Await Task.Delay(300)
            Me.Close()
        End If
    End Sub

End Class
