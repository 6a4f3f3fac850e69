Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Namespace Project3
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'You may look in the constructor to find out more detail on the next variable



    'For the sake of team work I place my Enemy object descriptions in a separate file to avoid conflicts relating to that part of GameBase I define.

    Private Function F(ByVal X As Single, ByVal Y As Single) As Single
    End Function
    ''' <summary>
    ''' Sets the materials and lights for the current LevelMajor. Levels 0, 2, 3, 5, 6 and 7 use
    ''' only light slot 0, placed at the player. Level 4 and every other value use one light per
    ''' entry of Q.Bulbs. Player.Loc and Tick are read only when this runs, so the light stays put
    ''' until it is called again.
    ''' </summary>
    Private Sub Lighting()

        If LevelMajor = 2 Then
            ' The level 2 walls get a faint opaque ambient, so they pick up a little of the
            ' lights' ambient colour instead of staying black where diffuse light does not reach.
            Wallpaper.Ambient = Color.FromArgb(&HFF, 8, 12, 12)
            Wallpaper.Diffuse = Color.White
        ElseIf LevelMajor = 6 Then
            Wallpaper.Ambient = Color.Black
            Wallpaper.Diffuse = Color.White
        Else
            Wallpaper.Ambient = Color.Black
            Wallpaper.Diffuse = Color.White
        End If
        ' Luminous takes its ambient and diffuse from Wallpaper. This line must stay after the
        ' level branches above and before Emissive is set below, or those values are lost.
        Luminous = Wallpaper
        If LevelMajor = 7 Then
            ' On level 7 everything drawn with Luminous glows a warm tint instead of white.
            Luminous.Emissive = Color.FromArgb(&HFF, 255, 224, 192)
        Else
            Luminous.Emissive = Color.White
        End If

        LavaMtrl.Ambient = Color.DarkRed        'Absorbs
        LavaMtrl.Emissive = Color.Red

        WaterMtrl.Ambient = Color.DarkBlue      'Absorbs
        WaterMtrl.Emissive = Color.DarkCyan

        GlasMtrl.Ambient = Color.DarkBlue       'Thus it is
        GlasMtrl.Emissive = Color.LightGray

        'You may comment out a few lights from where marked with << C >> and repeated under << . >> in this module if you want to explore for yourself what different lights do. 
        'comment out <<. >> to see what each light does by itself.
        Dim Z As Integer, ZL As Integer
        If LevelMajor = 0 Then
            'You am awaken to moonlight and you may have the whole screen full of moonlight if you wish it            << C >>
            D9.Lights(0).Type = LightType.Point                                             'Point shines from its Position in every direction
            ' With Type Point, Direction and both cone angles are ignored by Direct3D. They only
            ' take effect if Type is changed to Spot.
            D9.Lights(0).Direction = New Vector3(0, 1.0F, 0)                                'These should all point the same direction
            D9.Lights(0).Ambient = Color.White                                              'Each (ununsed) color has one more F than the last providing the Transparency or APlha setting
            'The next few light variables do not exist for Directional lights they are ignored.
            D9.Lights(0).Attenuation0 = 0       'the 0, 1, and 2 all control how light fades with distance. they are thought of as transparency.
            ' Direct3D scales the light by 1 / (Attenuation0 + Attenuation1*d + Attenuation2*d²).
            ' With 0 and 0.00075, a surface 1000 units away gets 1/0.75 ≈ 1.33 and one 4000 away
            ' gets 1/3 ≈ 0.33.
            D9.Lights(0).Attenuation1 = 0.00075F
            D9.Lights(0).Attenuation2 = 0.0F
            ' Past Range the light adds nothing, whatever the attenuation gives.
            D9.Lights(0).Range = 7000           'Below 1000 RoboSoccer looked less like Ambience (Reflection). There was a need for Reflection.
            '
            '           The following three light variables are good at controlling what Spot lights illuminate described below.
            D9.Lights(0).InnerConeAngle = PiFourth  'The range within which light is at its brightest
            D9.Lights(0).OuterConeAngle = PiHalf    'The range between the InnerConeAngle and the OuterConeAngle where Ligth fades from brightness to 0
            ' The light follows only the player's X and Y. It sits 20 units below the player,
            ' always at Z = -100.
            D9.Lights(0).Position = New Vector3(Player.Loc.X, Player.Loc.Y - 20, -100)      'As Always Cartesion Plane: Right is +X, Up is +Y, and Out of the Screen is +Z

            'Below, no matter what color it was wearing, your body as been lit with two colors. My Surface and my Reflection of politeness for your most gracious attentions.
            D9.Lights(0).Specular = Color.White         '09.01: As always makes for intense nmall highlights on my texture.
            D9.Lights(0).Diffuse = Color.White          '09.01: Low Diffuse makes everything suck up into its reflection of politeness


            ' << . >> point toward the camera. Positive is toward you. RoboSoccer is a LookAt situation in a serious overhead (IRL)
            '
            D9.Lights(0).Enabled = True                     'Always, otherwise why power it up and lunch a GameBase. Thus, this statemebt must be last (Kind of)
        ElseIf LevelMajor = 2 OrElse LevelMajor = 7 Then    '2 is Caverns and 7 is Icy Infernos
            '
            'This is located within your head-torch. A spot of light pointed forward whatever you are looking at will be well lit if you can see it.
            D9.Lights(0).Type = LightType.Point                                             'Point shines from its Position in every direction
            D9.Lights(0).Direction = New Vector3(0, 1.0F, 1.0F)                                'These should all point the same direction
            D9.Lights(0).Ambient = Color.LightGray                                              'Each (ununsed) color has one more F than the last providing the Transparency or APlha setting
            'The next few light variables do not exist for Directional lights they are ignored.
            D9.Lights(0).Attenuation0 = 0       'the 0, 1, and 2 all control how light fades with distance. they are thought of as transparency.
            D9.Lights(0).Attenuation1 = 0.00075F
            D9.Lights(0).Attenuation2 = 0.0F
            D9.Lights(0).Range = 7000           'Below 1000 RoboSoccer looked less like Ambience (Reflection). There was a need for Reflection.
            '
            '           The following three light variables are good at controlling what Spot lights illuminate described below.
            D9.Lights(0).InnerConeAngle = PiFourth  'The range within which light is at its brightest
            D9.Lights(0).OuterConeAngle = PiHalf    'The range between the InnerConeAngle and the OuterConeAngle where Ligth fades from brightness to 0
            D9.Lights(0).Position = New Vector3(Player.Loc.X, Player.Loc.Y - 20, -100)      'As Always Cartesion Plane: Right is +X, Up is +Y, and Out of the Screen is +Z

            'Below, no matter what color it was wearing, your body as been lit with two colors. My Surface and my Reflection of politeness for your most gracious attentions.
            D9.Lights(0).Specular = Color.White         '09.01: As always makes for intense nmall highlights on my texture.
            D9.Lights(0).Diffuse = Color.White          '09.01: Low Diffuse makes everything suck up into its reflection of politeness


            ' << . >> point toward the camera. Positive is toward you. RoboSoccer is a LookAt situation in a serious overhead (IRL)
            '
            D9.Lights(0).Enabled = True                     'Always, otherwise why power it up and lunch a GameBase. Thus, this statemebt must be last (Kind of)
        ElseIf LevelMajor = 3 Then
            '
            'This is located within your head-torch. A spot of light pointed forward whatever you are looking at will be well lit if you can see it.
            D9.Lights(0).Type = LightType.Point                                             'Point shines from its Position in every direction
            D9.Lights(0).Direction = New Vector3(0, 1.0F, 1.0F)                                'These should all point the same direction
            ' This branch matches the level 2/7 and level 5 branches except for Ambient. A change
            ' meant for every head-torch level has to be made in each one.
            D9.Lights(0).Ambient = Color.Bisque                                              'Each (ununsed) color has one more F than the last providing the Transparency or APlha setting
            'The next few light variables do not exist for Directional lights they are ignored.
            D9.Lights(0).Attenuation0 = 0       'the 0, 1, and 2 all control how light fades with distance. they are thought of as transparency.
            D9.Lights(0).Attenuation1 = 0.00075F
            D9.Lights(0).Attenuation2 = 0.0F
            D9.Lights(0).Range = 7000           'Below 1000 RoboSoccer looked less like Ambience (Reflection). There was a need for Reflection.
            '
            '           The following three light variables are good at controlling what Spot lights illuminate described below.
            D9.Lights(0).InnerConeAngle = PiFourth  'The range within which light is at its brightest
            D9.Lights(0).OuterConeAngle = PiHalf    'The range between the InnerConeAngle and the OuterConeAngle where Ligth fades from brightness to 0
            D9.Lights(0).Position = New Vector3(Player.Loc.X, Player.Loc.Y - 20, -100)      'As Always Cartesion Plane: Right is +X, Up is +Y, and Out of the Screen is +Z

            'Below, no matter what color it was wearing, your body as been lit with two colors. My Surface and my Reflection of politeness for your most gracious attentions.
            D9.Lights(0).Specular = Color.White         '09.01: As always makes for intense nmall highlights on my texture.
            D9.Lights(0).Diffuse = Color.White          '09.01: Low Diffuse makes everything suck up into its reflection of politeness


            ' << . >> point toward the camera. Positive is toward you. RoboSoccer is a LookAt situation in a serious overhead (IRL)
            '
            D9.Lights(0).Enabled = True                     'Always, otherwise why power it up and lunch a GameBase. Thus, this statemebt must be last (Kind of)
        ElseIf LevelMajor = 4 Then
            'This is one light for each lamp.
            'We like spot lights because we have greater control over where they illuminate. << C >>
            For Z = 0 To Q.Bulbs.Count - 1
                ' Bulb Z drives light slot Z. The bulb count must therefore stay within the number
                ' of lights the device can hold. An empty Q.Bulbs sets and enables no light here.
                Backdrop = Q.Bulbs(Z)
                D9.Lights(Z).Type = LightType.Point                         'Point is slightly Directional (erroneous Direction property will cure DX quirk), slightly theoretical locational, slightly 'infinite radius' just enough different from Directional to be more useful.
                D9.Lights(Z).Attenuation0 = 0                               'A calculation parameter for dimming with distance.
                D9.Lights(Z).Range = 30000                                  'A calculation parameter for reaches of a Point light (So it is not 'infinite')
                ' Over 30000 units, 0.0005 gives 1/(0.0005*d). That is 1.0 at d = 2000 and 0.2 at
                ' d = 10000.
                D9.Lights(Z).Attenuation1 = 0.0005                          'A calculation parameter for dimming with distance.
                D9.Lights(Z).Attenuation2 = 0.0F
                ' The light sits 4 units in from the bulb rectangle's Left/Top corner. A bulb at
                ' Left 100, Top 50 lights from (104, 54, -100).
                D9.Lights(Z).Position = New Vector3(Backdrop.Left + 4, Backdrop.Top + 4, -100)       'We only need to represent the location of the person who is being lit, which is anything that comes into the room and stops in the lit lamp(s).
                ' Odd slots are AliceBlue and even slots are LightSalmon. Reordering Q.Bulbs swaps
                ' which lamp gets which colour.
                If (Z Mod 2) = 1 Then
                    D9.Lights(Z).Ambient = Color.AliceBlue
                    D9.Lights(Z).Specular = Color.AliceBlue
                    D9.Lights(Z).Diffuse = Color.AliceBlue
                Else
                    D9.Lights(Z).Ambient = Color.LightSalmon                    'Each (ununsed) color has one more F than the last providing the Transparency or APlha setting
                    D9.Lights(Z).Specular = Color.LightSalmon                   'The highlights will be colorful on these splash (Rectangle) prop
                    D9.Lights(Z).Diffuse = Color.LightSalmon                    'Don't get confused, Diffuse is what we can see on the texture of the Backdrop properites
                End If

                D9.Lights(Z).Enabled = True                                 'Commit!
            Next Z
        ElseIf LevelMajor = 5 Then
            '
            'This is located within your head-torch. A spot of light pointed forward whatever you are looking at will be well lit if you can see it.
            D9.Lights(0).Type = LightType.Point                                             'Point shines from its Position in every direction
            D9.Lights(0).Direction = New Vector3(0, 1.0F, 1.0F)                                'These should all point the same direction
            D9.Lights(0).Ambient = Color.LightGoldenrodYellow                                              'Each (ununsed) color has one more F than the last providing the Transparency or APlha setting
            'The next few light variables do not exist for Directional lights they are ignored.
            D9.Lights(0).Attenuation0 = 0       'the 0, 1, and 2 all control how light fades with distance. they are thought of as transparency.
            D9.Lights(0).Attenuation1 = 0.00075F
            D9.Lights(0).Attenuation2 = 0.0F
            D9.Lights(0).Range = 7000           'Below 1000 RoboSoccer looked less like Ambience (Reflection). There was a need for Reflection.
            '
            '           The following three light variables are good at controlling what Spot lights illuminate described below.
            D9.Lights(0).InnerConeAngle = PiFourth  'The range within which light is at its brightest
            D9.Lights(0).OuterConeAngle = PiHalf    'The range between the InnerConeAngle and the OuterConeAngle where Ligth fades from brightness to 0
            D9.Lights(0).Position = New Vector3(Player.Loc.X, Player.Loc.Y - 20, -100)      'As Always Cartesion Plane: Right is +X, Up is +Y, and Out of the Screen is +Z

            'Below, no matter what color it was wearing, your body as been lit with two colors. My Surface and my Reflection of politeness for your most gracious attentions.
            D9.Lights(0).Specular = Color.White         '09.01: As always makes for intense nmall highlights on my texture.
            D9.Lights(0).Diffuse = Color.White          '09.01: Low Diffuse makes everything suck up into its reflection of politeness


            ' << . >> point toward the camera. Positive is toward you. RoboSoccer is a LookAt situation in a serious overhead (IRL)
            '
            D9.Lights(0).Enabled = True                     'Always, otherwise why power it up and lunch a GameBase. Thus, this statemebt must be last (Kind of)
        ElseIf LevelMajor = 6 Then
            '
            'This is located within your head-torch. A spot of light pointed forward whatever you are looking at will be well lit if you can see it.
            D9.Lights(0).Type = LightType.Point                                             'Point shines from its Position in every direction
            D9.Lights(0).Direction = New Vector3(0, 1.0F, 1.0F)                                'These should all point the same direction
            'The next few light variables do not exist for Directional lights they are ignored.
            D9.Lights(0).Attenuation1 = 0.001 * Math.Sin(Tick / 60) + 0.001       'the 0, 1, and 2 all control how light fades with distance. they are thought of as transparency.
            D9.Lights(0).Attenuation0 = 0
            D9.Lights(0).Attenuation2 = 0.0F
            D9.Lights(0).Range = 7000           'Below 1000 RoboSoccer looked less like Ambience (Reflection). There was a need for Reflection.
            '
            '           The following three light variables are good at controlling what Spot lights illuminate described below.
            D9.Lights(0).InnerConeAngle = PiFourth  'The range within which light is at its brightest
            D9.Lights(0).OuterConeAngle = PiHalf    'The range between the InnerConeAngle and the OuterConeAngle where Ligth fades from brightness to 0
            D9.Lights(0).Position = New Vector3(Player.Loc.X, Player.Loc.Y - 20, -100)      'As Always Cartesion Plane: Right is +X, Up is +Y, and Out of the Screen is +Z

            'Below, no matter what color it was wearing, your body as been lit with two colors. My Surface and my Reflection of politeness for your most gracious attentions.
            D9.Lights(0).Ambient = Color.LightGray
            D9.Lights(0).Diffuse = Color.White          '09.01: Low Diffuse makes everything suck up into its reflection of politeness
            D9.Lights(0).Specular = Color.FromArgb(&HFF, 255, 0, 123)         '09.01: As always makes for intense nmall highlights on my texture.


            ' << . >> point toward the camera. Positive is toward you. RoboSoccer is a LookAt situation in a serious overhead (IRL)
            '
            D9.Lights(0).Enabled = True                     'Always, otherwise why power it up and lunch a GameBase. Thus, this statemebt must be last (Kind of)
        Else
            ' This branch catches LevelMajor 1, 8 and any value not handled above.
            For Z = 0 To Q.Bulbs.Count - 1
                Backdrop = Q.Bulbs(Z)
                D9.Lights(Z).Type = LightType.Point                                             'Point is slightly Directional (erroneous Direction property will cure DX quirk), slightly theoretical locational, slightly 'infinite radius' just enough different from Directional to be more useful.
                D9.Lights(Z).Ambient = Color.Cornsilk                                           'Each (ununsed) color has one more F than the last providing the Transparency or APlha setting
                D9.Lights(Z).Attenuation0 = 0                                                   'A calculation parameter for dimming with distance.
                ' LevelMajor 8 is tested first, so on level 8 LevelMinor has no effect on the
                ' bulbs.
                If LevelMajor = 8 Then
                    D9.Lights(Z).Range = 15000
                    D9.Lights(Z).Attenuation1 = 0.001                  'A calculation parameter for dimming with distance.
                    D9.Lights(Z).Attenuation2 = 0.0F
                ElseIf LevelMinor = 1 Then
                    D9.Lights(Z).Range = 5000                                                   'A calculation parameter for reaches of a Point light (So it is not 'infinite')
                    D9.Lights(Z).Attenuation1 = 0.0                  'A calculation parameter for dimming with distance.
                    ' This uses purely squared fading: 1/(0.000005*d²) is 1.0 at about 447 units,
                    ' 0.2 at 1000, and nearly nothing well before the 5000 Range.
                    D9.Lights(Z).Attenuation2 = 0.000005F                            'Fascinating but I doubt you need to play with this.
                Else
                    D9.Lights(Z).Range = 30000                                                   'A calculation parameter for reaches of a Point light (So it is not 'infinite')
                    D9.Lights(Z).Attenuation1 = 0.0005                  'A calculation parameter for dimming with distance.
                    D9.Lights(Z).Attenuation2 = 0.0F                            'A calculation parameter for dimming with distance.

                End If
                D9.Lights(Z).Position = New Vector3(Backdrop.Left + 4, Backdrop.Top + 4, -100)  'We only need to represent the location of the person who is being lit, which is anything that comes into the room and stops in the lit lamp(s).
                D9.Lights(Z).Specular = Color.Cornsilk                                          'The highlights will be honestly natural on these stationary props, and slightimes disorienting on movables.
                D9.Lights(Z).Diffuse = Color.Cornsilk                                          'Don't get confused, Diffuse is what we can see on the texture of the Backdrop properites
                D9.Lights(Z).Enabled = True                                                     'Commit!
            Next Z
        End If

    End Sub
    ''' <summary>
    ''' Sets projection, view and the Mx(0) world matrix. LookAtRH needs Camera to differ from
    ''' FocusPt and CamNormal not parallel to the line between them, or the view matrix degenerates.
    ''' Mx must already hold at least one element.
    ''' </summary>
    Private Sub SetMatrices()
        'This CasOverWhacker was a recent addition that when it works it provides a p easing view of the max distance of your View Range for the player. 
        'It allows the player to see all kinds of things you'd like him to see before they are seen in your APP. and it is with proper balance 
        'feeling fair to the human looking through their eyes only into the APP. Propper balancing that hints at where something thrown at them might 
        'came from also adds Skill to the game. Don't Over do it or Clutter up your presentations if you use it. 
        'It also used the smallest SDK function I could ever imagine using with this class
        If Player.VisionUp Then
            ' 1.25 radians is about 71.6 degrees, against 60 degrees otherwise, so looking up
            ' shows more of the scene. Aspect 1 assumes a square view; a wider window stretches
            ' the image sideways. Anything nearer than 0.1 or farther than 1000 is clipped.
            D9.Transform.Projection = Matrix.PerspectiveFovRH(1.25F, 1, 0.1F, 1000)
        Else
            ' The projection and LookAtRH are both right-handed; switching only one of them to the
            ' LH form mirrors the scene.
            D9.Transform.Projection = Matrix.PerspectiveFovRH(PiThird, 1, 0.1F, 1000)
        End If
        'This viewjust nows needs you to see how simple this function could be at its minimal basic usage.
        D9.Transform.View = Matrix.LookAtRH(Camera, FocusPt, CamNormal)
        'If I don't Clear the Constructor for he next time then an area of the sky on next turn will be a blank image. That would also prevent 'gluing two sides/vertices together
        'By translating in the next step.
        Mx(0) = Matrix.RotationX(PiHalf)             'Establishes that we are on the ground, but true in either case on any position or angle.
        ' Multiply appends, so this scale acts after the rotation and stretches along world Z.
        ' Model +Y has already been turned onto +Z, so model (0,1,0) becomes (0,0,1) and then
        ' (0,0,4).
        Mx(0).Multiply(Matrix.Scaling(1, 1, 4)) '-> Physically true but not GPU Friendly.
        ' Translation goes last so it is not scaled or rotated. Model (0,1,0) ends at (2,2,4).
        Mx(0).Multiply(Matrix.Translation(2, 2, 0)) '-> Easiest, so it goes last in this process. Other Matrix Media operations included if supplied only a single scalar argument
        'The building of a Matrix is always done in this order. 1. Scale, 2. Rotate, 3. Translate   
    End Sub

End Class
End Namespace
