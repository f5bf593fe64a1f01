''' <summary>
''' When the day cached in PubLsObjFRT_Source.Item(0) is no longer today, the objectives are
''' reloaded first, before any data thread starts.
''' </summary>
Module Module_Cache_Mincir
    'Fichier pour la gestion du cache

    'Objectifs
    Sub MiseAJour()

        'Ensuite, il faut actualiser le cache
        'Pour cela, il faut connaitre les objectifs (Ce sont des variables statiques pour chaque usinage)

        'Une fois arrivé là, il faut verifier que l'on est toujours sur le même jour
        If Format(Date.Now, "yyyyMMdd") <> PubLsObjFRT_Source.Item(0) Then
            'Si ces objectifs ne sont plus cohérents, il faudra les mettre à jour
            Call Module_Cache_Charge.RechargeObjectif()
        End If

        '--------------------------------------------------------------------------------------------
        ' Definition variables
        '--------------------------------------------------------------------------------------------
        Dim threadLecLayout As New System.Threading.Thread(AddressOf SiteWeb_LayOut.ChargeBDD)
        Dim threadLecFiltre As New System.Threading.Thread(AddressOf SiteWeb_Filtre.ChargeBDD)
        Dim threadART As New System.Threading.Thread(AddressOf Module_ADO_GPAO_ODBC.LectureART)
        Dim threadGPAO As New System.Threading.Thread(AddressOf Module_ADO_GPAO_ODBC.LectureBaseGPAO)


        '! Lancement des différentes tâches

        'Lancement de la bdd SQL (Layout)
        threadLecLayout.Start()

        'Lancement de la bdd SQL (Filtre)
        threadLecFiltre.Start()

        'Lancement de la bdd ACCESS (ART)
        threadART.Start()

        'Chargement des fichiers de la GPAO (-> bdd ODBC et INI)
        threadGPAO.Start()

        'Attente de tous les threads
        threadLecLayout.Join()
        ' These joins come only after all four threads have started, so the loads run side by
        ' side. MiseAJour returns only once every thread has ended, in whatever order they finish.
        threadLecFiltre.Join()
        threadART.Join()
        threadGPAO.Join()

    End Sub
End Module
