''' <summary>
''' Holds process-wide state and a table of interface and log texts in six languages. The
''' module-level fields are set once, in declaration order, before the module is first used. Several
''' of them take a snapshot of the log directory setting, the computer name, clock readings, time
''' zone names and the results of three functions from Module_PublicFunctions, so these values do
''' not refresh while the program runs. LanguagesToArray fills varMulti, a 72-by-6 grid addressed as
''' (message row, language column); until it runs, every cell is Nothing. Other fields start at
''' their type defaults or the literal shown, and any later change comes from code outside this
''' module.
''' </summary>
Module PublicVariables
    '##############################################################################################
    ' DO NOT MODIFY ANY OF THE VARIABLES EXCEPT SELECTEDPROCESSES
    '##############################################################################################
    Public SelectedProcesses As Integer
    ''' <summary>
    ''' Starts at 0 and nothing in this module changes it; because module fields are shared, every
    ''' form or routine reading it sees the same count.
    ''' </summary>
    Public varPendingProcesses As Integer
    ''' <summary>
    ''' Declared without an As clause, so this field and varTimeEnd below are Object; they start as
    ''' Nothing and can hold any value, with type checks deferred to run time.
    ''' </summary>
    Public varTimeStart
    Public varTimeEnd
    ''' <summary>
    ''' Read from My.Settings once, when the module is initialized; changing the setting afterwards
    ''' does not update this field, and assigning this field does not write back to the setting.
    ''' </summary>
    Public varLogDirectory As String = My.Settings.LogDirectory
    ''' <summary>
    ''' This flag and varTaskCompleted, varError and varDeleteFiles below start False and stay False
    ''' until code outside this module sets them; the module never resets them.
    ''' </summary>
    Public varSaveAs As Boolean
    ''' <summary>
    ''' Both language strings start as Nothing, not as an empty string, so a reader that calls
    ''' string methods on them before they are assigned would throw.
    ''' </summary>
    Public varLanguageUser As String
    Public varLanguageOS As String
    ''' <summary>
    ''' Its default of 0 coincides with the English column of varMulti; any value used as a varMulti
    ''' column must stay within 0 to 5 or the array access throws IndexOutOfRangeException.
    ''' </summary>
    Public varLanguageNumber As Integer
    Public varTaskCompleted As Boolean
    Public varError As Boolean
    Public varDeleteFiles As Boolean
    ''' <summary>
    ''' A snapshot of the machine name taken at initialization; a rename while the program is
    ''' running is not reflected here.
    ''' </summary>
    Public ComputerName As String = My.Computer.Name
    ''' <summary>
    ''' The bound 9 is inclusive, so the array has ten slots, indices 0 to 9, each starting as
    ''' VariantType.Empty, the enum's zero value.
    ''' </summary>
    Public varToDo(9) As VariantType
    ''' <summary>
    ''' This flag and SFC_Executed below start False on every program start because module fields
    ''' live only in memory; rows 66 and 67 of varMulti hold the texts about running DISM or SFC a
    ''' second time without a reboot.
    ''' </summary>
    Public DISM_Executed As Boolean = False
    Public SFC_Executed As Boolean = False
    ''' <summary>
    ''' OSDetected, timestamp and TextData all start as Nothing and are not assigned anywhere in
    ''' this module.
    ''' </summary>
    Public OSDetected As String
    Public timestamp As String
    Public TextData As String
    ''' <summary>
    ''' Formatted once at initialization with a 24-hour pattern; a clock reading of 2:05:09 PM gives
    ''' the time part "14:05:09", and the zero-padded year-month-day order makes these strings sort
    ''' in time order.
    ''' </summary>
    Public varAppTimeStart As String = Format(My.Computer.Clock.LocalTime, "yyyy-MM-dd HH:mm:ss")
    ''' <summary>
    ''' Must stay above standard and daylight: initializers run top to bottom, so if zone were
    ''' declared after them it would still be Nothing when they read it, and the resulting
    ''' NullReferenceException would surface as a TypeInitializationException.
    ''' </summary>
    Public zone As TimeZoneInfo = TimeZoneInfo.Local 'Get Local Time
    ''' <summary>
    ''' Both names are read from the zone captured above, once, so a time zone change made while the
    ''' program runs is not seen here.
    ''' </summary>
    Public standard As String = zone.StandardName 'Get Standard time name
    Public daylight As String = zone.DaylightName 'Get Daylight time name
    ''' <summary>
    ''' A separate clock reading from varAppTimeStart, taken a moment later in the initializer
    ''' sequence, so the two strings can differ if the seconds roll over between them.
    ''' </summary>
    Public local As String = Format(Date.Now, "yyyy-MM-dd HH:mm:ss") 'Get Local datetime
    ''' <summary>
    ''' Uses the same pattern as local but with UTC, and the string carries no zone marker, so the
    ''' text alone cannot tell the two apart; their difference is the local offset.
    ''' </summary>
    Public universal As String = Format(Date.UtcNow, "yyyy-MM-dd HH:mm:ss") 'Get time in UTC
    ''' <summary>
    ''' This and the next two initializers call functions in Module_PublicFunctions during module
    ''' initialization; if any of them throws, the whole module fails with
    ''' TypeInitializationException and stays unusable for the rest of the process.
    ''' </summary>
    Public varCpuId As String = Pro_Tech_for_windows.Module_PublicFunctions.CpuId() 'Get CPU ID
    Public varMotherboardId As String = Pro_Tech_for_windows.Module_PublicFunctions.GetMotherBoardID() 'Get motherboard serial number
    Public varMotherboardManufacturer As String = Pro_Tech_for_windows.Module_PublicFunctions.GetMotherBoardManufacturer() 'Get motherboard manufacturer
    ''' <summary>
    ''' Set to Nothing explicitly, which is also a String field's default, so this line and the next
    ''' do not change the starting value.
    ''' </summary>
    Public varLicenseName As String = Nothing
    Public varLicenseKey As String = Nothing
    ''' <summary>
    ''' The only non-zero numeric default among the fields; it stays 10 until code outside this
    ''' module assigns it.
    ''' </summary>
    Public varHowManytimes As Integer = 10

    '##############################################################################################

    Public varMulti(,) As String = New String(71, 5) {}
    ''' <summary>
    ''' Fills every cell of varMulti with a fixed string and has no other effect; it must run before
    ''' any cell is read, or the read yields Nothing. Rows run 0 to 71 and columns 0 to 5, exactly
    ''' the inclusive bounds of New String(71, 5), so all 432 cells are set. Adding a row beyond 71
    ''' without raising the first bound throws IndexOutOfRangeException at that assignment and
    ''' leaves every later row unset. Calling the function again only rewrites the same strings.
    ''' </summary>
    Public Function LanguagesToArray()
        '-----------------------------------------------------------
        ' 0 English - 1 Spanish - 2 Italian - 3 Portuguese - 4 French - 5 German
        '-----------------------------------------------------------

        'Computer name inf string
        varMulti(0, 0) = "Computer name: "
        ' Cells are read as varMulti(row, column); for example varMulti(0, 1) returns the Spanish
        ' label on this line. Labels like this end in ": " so a value can be appended directly.
        varMulti(0, 1) = "Nombre del equipo: "
        varMulti(0, 2) = "Nome del computer: "
        varMulti(0, 3) = "Nome do computador: "
        varMulti(0, 4) = "Nom de l'ordinateur : "
        varMulti(0, 5) = "Name des Computers: "

        'Started at: 
        varMulti(1, 0) = "Started at: "
        ' Rows 1 and 30 both label a start time but with different wording ("Started at: " and
        ' "Started: "), so callers must pick the row whose text fits their output.
        varMulti(1, 1) = "Se inició a las: "
        varMulti(1, 2) = "Avviato alle: "
        varMulti(1, 3) = "Iniciado às: "
        varMulti(1, 4) = "Démarré à : "
        varMulti(1, 5) = "Gestartet um: "

        'Local computer time (24-hour format): 
        varMulti(2, 0) = "Local computer time (24-hour format): "
        ' The "24-hour format" wording matches the HH pattern used by the time strings at the top
        ' of the module.
        varMulti(2, 1) = "Hora local de la computadora (Formato de 24 horas): "
        varMulti(2, 2) = "Ora del computer locale (Formato 24 ore): "
        varMulti(2, 3) = "Hora local do computador (Formato 24 horas): "
        varMulti(2, 4) = "Heure locale de l'ordinateur (Format 24 heures): "
        varMulti(2, 5) = "Lokale Computerzeit (24-Stunden-Format): "

        'Operating system type: 
        varMulti(3, 0) = "Operating system type: "
        varMulti(3, 1) = "Tipo de sistema operativo: "
        varMulti(3, 2) = "Tipo di sistema operativo: "
        varMulti(3, 3) = "Tipo de sistema operacional: "
        varMulti(3, 4) = "Type de système d'exploitation : "
        varMulti(3, 5) = "Betriebssystemtyp: "

        'Version:
        varMulti(4, 0) = "Version: "
        ' Columns 0, 4 and 5 hold the same text on this row; each still needs its own assignment,
        ' because a skipped cell stays Nothing.
        varMulti(4, 1) = "Versión: "
        varMulti(4, 2) = "Versione: "
        varMulti(4, 3) = "Versão: "
        varMulti(4, 4) = "Version: "
        varMulti(4, 5) = "Version: "

        'Platform: 
        varMulti(5, 0) = "Platform: "
        varMulti(5, 1) = "Plataforma: "
        varMulti(5, 2) = "Piattaforma: "
        varMulti(5, 3) = "Plataforma: "
        varMulti(5, 4) = "Plate-forme : "
        varMulti(5, 5) = "Plattform: "

        'Motherboard model: 
        varMulti(6, 0) = "Motherboard model: "
        varMulti(6, 1) = "Modelo de placa base: "
        varMulti(6, 2) = "Modello della scheda madre: "
        varMulti(6, 3) = "Modelo da placa-mãe: "
        varMulti(6, 4) = "Modèle de carte mère : "
        varMulti(6, 5) = "Modell des Motherboards: "

        'Total RAM: 
        varMulti(7, 0) = "Total RAM: "
        ' Rows 6, 7 and 53 to 54 are hardware labels; like the others they carry only the caption
        ' and rely on the caller to append the value.
        varMulti(7, 1) = "Memoria RAM total: "
        varMulti(7, 2) = "Memoria RAM totale: "
        varMulti(7, 3) = "Memória RAM total: "
        varMulti(7, 4) = "Mémoire RAM totale : "
        varMulti(7, 5) = "Gesamter Arbeitsspeicher: "

        'Operating System Drive: 
        varMulti(8, 0) = "Operating System Drive: "
        varMulti(8, 1) = "Unidad del sistema operativo: "
        varMulti(8, 2) = "Unità del sistema operativo: "
        varMulti(8, 3) = "Unidade do sistema operacional: "
        varMulti(8, 4) = "Lecteur du système d'exploitation : "
        varMulti(8, 5) = "Betriebssystem-Laufwerk: "

        'Operating System Folder: 
        varMulti(9, 0) = "Operating System Folder: "
        varMulti(9, 1) = "Carpeta del sistema operativo: "
        varMulti(9, 2) = "Cartella del sistema operativo: "
        varMulti(9, 3) = "Pasta do sistema operacional: "
        varMulti(9, 4) = "Dossier du système d'exploitation : "
        varMulti(9, 5) = "Betriebssystem-Ordner: "

        'Operating System System32 Folder: 
        varMulti(10, 0) = "Operating System System32 Folder: "
        varMulti(10, 1) = "Carpeta System32 del sistema operativo: "
        varMulti(10, 2) = "Cartella System32 del sistema operativo: "
        varMulti(10, 3) = "Pasta System32 do sistema operacional: "
        varMulti(10, 4) = "Dossier System32 du système d'exploitation : "
        varMulti(10, 5) = "Betriebssystem-Ordner System32: "

        'User Desktop Folder: 
        varMulti(11, 0) = "User Desktop Folder: "
        varMulti(11, 1) = "Carpeta de escritorio del usuario: "
        varMulti(11, 2) = "Cartella desktop dell'utente: "
        varMulti(11, 3) = "Pasta da área de trabalho do usuário: "
        varMulti(11, 4) = "Dossier du bureau de l'utilisateur : "
        varMulti(11, 5) = "Desktop-Ordner des Benutzers: "

        'User Documents Folder: 
        varMulti(12, 0) = "User Documents Folder: "
        varMulti(12, 1) = "Carpeta Mis Documentos del usuario: "
        varMulti(12, 2) = "Cartella Documenti dell'utente: "
        varMulti(12, 3) = "Pasta Meus Documentos do usuário: "
        varMulti(12, 4) = "Dossier Mes documents de l'utilisateur : "
        varMulti(12, 5) = "Benutzerordner Eigene Dateien: "

        'System User Folder: 
        varMulti(13, 0) = "System User Folder: "
        varMulti(13, 1) = "Carpeta de usuario del sistema: "
        varMulti(13, 2) = "Cartella utente di sistema: "
        varMulti(13, 3) = "Pasta do usuário do sistema: "
        varMulti(13, 4) = "Dossier utilisateur système : "
        varMulti(13, 5) = "Benutzerordner des Systems: "

        'System User Temp Folder: 
        varMulti(14, 0) = "System User Temp Folder: "
        varMulti(14, 1) = "Carpeta temporal de usuario del sistema: "
        varMulti(14, 2) = "Cartella temporanea utente di sistema: "
        varMulti(14, 3) = "Pasta temporária do usuário do sistema: "
        varMulti(14, 4) = "Dossier temporaire utilisateur système : "
        varMulti(14, 5) = "Temporärer Ordner des Systembenutzers: "

        'Volume label:
        varMulti(15, 0) = "Volume label: "
        ' Rows 15 to 23 form a block of drive-property labels, each ending in a space so a value
        ' can follow without a separator.
        varMulti(15, 1) = "Etiqueta del volumen: "
        varMulti(15, 2) = "Etichetta del volume: "
        varMulti(15, 3) = "Etiqueta de volume: "
        varMulti(15, 4) = "Libellé du volume : "
        varMulti(15, 5) = "Volumenbezeichnung: "

        'Drive name: 
        varMulti(16, 0) = "Drive name: "
        varMulti(16, 1) = "Nombre de la unidad: "
        varMulti(16, 2) = "Nome dell'unità: "
        varMulti(16, 3) = "Nome da unidade: "
        varMulti(16, 4) = "Nom de l'unité : "
        varMulti(16, 5) = "Laufwerksname: "

        'Drive type:
        varMulti(17, 0) = "Drive type: "
        varMulti(17, 1) = "Tipo de unidad: "
        varMulti(17, 2) = "Tipo di unità: "
        varMulti(17, 3) = "Tipo de unidade: "
        varMulti(17, 4) = "Type d'unité : "
        varMulti(17, 5) = "Laufwerkstyp: "

        'Ready: 
        varMulti(18, 0) = "Ready: "
        ' The Italian and Portuguese columns hold identical text here; rows do not have to differ
        ' between languages.
        varMulti(18, 1) = "Listo: "
        varMulti(18, 2) = "Pronto: "
        varMulti(18, 3) = "Pronto: "
        varMulti(18, 4) = "Prêt : "
        varMulti(18, 5) = "Bereit: "

        'Drive format: 
        varMulti(19, 0) = "Drive format: "
        varMulti(19, 1) = "Formato de la unidad: "
        varMulti(19, 2) = "Formato unità: "
        varMulti(19, 3) = "Formato da unidade: "
        varMulti(19, 4) = "Format de l'unité : "
        varMulti(19, 5) = "Laufwerksformat: "

        'Root directory: 
        varMulti(20, 0) = "Root directory: "
        varMulti(20, 1) = "Directorio raíz: "
        varMulti(20, 2) = "Directory principale: "
        varMulti(20, 3) = "Diretório raiz: "
        varMulti(20, 4) = "Répertoire racine : "
        varMulti(20, 5) = "Stammverzeichnis: "

        'Total Size: 
        varMulti(21, 0) = "Total Size: "
        varMulti(21, 1) = "Tamaño total: "
        varMulti(21, 2) = "Dimensione totale: "
        varMulti(21, 3) = "Tamanho total: "
        varMulti(21, 4) = "Taille totale : "
        varMulti(21, 5) = "Gesamtgröße: "

        'Available free space: 
        varMulti(22, 0) = "Available free space: "
        varMulti(22, 1) = "Espacio libre disponible: "
        varMulti(22, 2) = "Spazio libero disponibile: "
        varMulti(22, 3) = "Espaço livre disponível: "
        varMulti(22, 4) = "Espace libre disponible : "
        varMulti(22, 5) = "Verfügbarer freier Speicherplatz: "

        'Used space: 
        varMulti(23, 0) = "Used space: "
        varMulti(23, 1) = "Espacio utilizado: "
        varMulti(23, 2) = "Spazio utilizzato: "
        varMulti(23, 3) = "Espaço utilizado: "
        varMulti(23, 4) = "Espace utilisé : "
        varMulti(23, 5) = "Belegter Speicherplatz: "

        'Drives Found: 
        varMulti(24, 0) = "Drives Found: "
        varMulti(24, 1) = "Unidades encontradas: "
        varMulti(24, 2) = "Unità trovate: "
        varMulti(24, 3) = "Unidades encontradas: "
        varMulti(24, 4) = "Unités trouvées : "
        varMulti(24, 5) = "Gefundene Laufwerke: "

        'It is imperative to close all applications before proceeding. If you do not close all applications, your system may become unstable.
        varMulti(25, 0) = "It is imperative to close all applications before proceeding. If you do not close all applications, your system may become unstable."
        ' From this row on, many entries are complete sentences without a trailing space, so
        ' anything appended after them needs its own separator.
        varMulti(25, 1) = "Es imperativo cerrar todas las aplicaciones antes de continuar. Si no cierra todas las aplicaciones antes de continuar, su sistema se volverá inestable."
        varMulti(25, 2) = "È imperativo chiudere tutte le applicazioni prima di procedere. Se non chiudi tutte le applicazioni, il sistema diventerà instabile."
        varMulti(25, 3) = "É imperativo fechar todos os aplicativos antes de prosseguir. Se você não fechar todos os aplicativos, seu sistema ficará instável."
        varMulti(25, 4) = "Il est impératif de fermer toutes les applications avant de continuer. Si vous ne fermez pas toutes les applications, votre système deviendra instable."
        varMulti(25, 5) = "Es ist zwingend erforderlich, alle Anwendungen zu schließen, bevor Sie fortfahren. Wenn Sie nicht alle Anwendungen schließen, wird Ihr System instabil."

        'Consider yourself warned...
        varMulti(26, 0) = "Consider yourself warned..."
        varMulti(26, 1) = "Está advertido..."
        varMulti(26, 2) = "Sei stato avvisato..."
        varMulti(26, 3) = "Você foi avisado..."
        varMulti(26, 4) = "Vous voilà prévenu..."
        varMulti(26, 5) = "Sie sind gewarnt..."

        'Are you sure you have closed all applications?
        varMulti(27, 0) = "Are you sure you have closed all applications?"
        varMulti(27, 1) = "¿Está seguro de haber cerrado todas las aplicaciones?"
        varMulti(27, 2) = "Sei sicuro di aver chiuso tutte le applicazioni?"
        varMulti(27, 3) = "Tem certeza de que fechou todos os aplicativos?"
        varMulti(27, 4) = "Êtes-vous sûr d'avoir fermé toutes les applications ?"
        varMulti(27, 5) = "Sind Sie sicher, dass Sie alle Anwendungen geschlossen haben?"

        'Warning!
        varMulti(28, 0) = "Warning!"
        ' A short text with no trailing separator, unlike the labels above; rows 28, 36, 40 and 46
        ' have this form.
        varMulti(28, 1) = "¡Advertencia!"
        varMulti(28, 2) = "Avvertimento!"
        varMulti(28, 3) = "Aviso!"
        varMulti(28, 4) = "Avertissement !"
        varMulti(28, 5) = "Warnung!"

        'Please wait...
        varMulti(29, 0) = "Please wait..."
        varMulti(29, 1) = "Espere..."
        varMulti(29, 2) = "Attendere..."
        varMulti(29, 3) = "Aguarde..."
        varMulti(29, 4) = "Veuillez patienter..."
        varMulti(29, 5) = "Bitte warten..."

        'Started: 
        varMulti(30, 0) = "Started: "
        varMulti(30, 1) = "Iniciado: "
        varMulti(30, 2) = "Iniziato: "
        varMulti(30, 3) = "Iniciado: "
        varMulti(30, 4) = "Démarré : "
        varMulti(30, 5) = "Gestartet: "

        'Ended: 
        varMulti(31, 0) = "Ended: "
        varMulti(31, 1) = "Finalizado: "
        varMulti(31, 2) = "Terminato: "
        varMulti(31, 3) = "Finalizado: "
        varMulti(31, 4) = "Terminé : "
        varMulti(31, 5) = "Beendet: "

        'Total time: 
        varMulti(32, 0) = "Total time: "
        varMulti(32, 1) = "Tiempo total: "
        varMulti(32, 2) = "Tempo totale: "
        varMulti(32, 3) = "Tempo total: "
        varMulti(32, 4) = "Durée totale : "
        varMulti(32, 5) = "Gesamtzeit: "

        'All requested tasks have been completed.
        varMulti(33, 0) = "All requested tasks have been completed."
        varMulti(33, 1) = "Todas las tareas solicitadas se han completado."
        varMulti(33, 2) = "Tutte le attività richieste sono state completate."
        varMulti(33, 3) = "Todas as tarefas solicitadas foram concluídas."
        varMulti(33, 4) = "Toutes les tâches demandées ont été effectuées."
        varMulti(33, 5) = "Alle angeforderten Aufgaben wurden abgeschlossen."

        'You can restart your computer now.
        varMulti(34, 0) = "You can restart your computer now."
        varMulti(34, 1) = "Puede reiniciar su equipo ahora."
        varMulti(34, 2) = "Può riavviare il computer adesso."
        varMulti(34, 3) = "Você pode reiniciar seu computador agora."
        varMulti(34, 4) = "Vous pouvez redémarrer votre ordinateur maintenant."
        varMulti(34, 5) = "Sie können Ihren Computer jetzt neu starten."

        'Do you want to restart your computer right now?
        varMulti(35, 0) = "Do you want to restart your computer right now?"
        varMulti(35, 1) = "¿Desea reiniciar su equipo ahora mismo?"
        varMulti(35, 2) = "Desidera riavviare il computer adesso?"
        varMulti(35, 3) = "Deseja reiniciar seu computador agora?"
        varMulti(35, 4) = "Voulez-vous redémarrer votre ordinateur maintenant ?"
        varMulti(35, 5) = "Möchten Sie Ihren Computer jetzt neu starten?"

        'Question:
        varMulti(36, 0) = "Question:"
        ' Punctuation differs by column on this row: English ends in ":" while the other five end
        ' in "!", so code should not depend on a row's last character.
        varMulti(36, 1) = "¡Consulta!"
        varMulti(36, 2) = "Domanda!"
        varMulti(36, 3) = "Consulta!"
        varMulti(36, 4) = "Question !"
        varMulti(36, 5) = "Frage!"

        'None of the above tasks were executed...
        varMulti(37, 0) = "None of the above tasks were executed..."
        varMulti(37, 1) = "Ninguna de las tareas anteriores se ejecutó..."
        varMulti(37, 2) = "Nessuna delle attività precedenti è stata eseguita..."
        varMulti(37, 3) = "Nenhuma das tarefas acima foi executada..."
        varMulti(37, 4) = "Aucune des tâches ci-dessus n'a été exécutée..."
        varMulti(37, 5) = "Keine der oben genannten Aufgaben wurde ausgeführt..."

        'No changes have been made to any folder.
        varMulti(38, 0) = "No changes have been made to any folder."
        varMulti(38, 1) = "No se han realizado cambios en ninguna carpeta."
        varMulti(38, 2) = "Non è stata apportata alcuna modifica a nessuna cartella."
        varMulti(38, 3) = "Não foram feitas alterações em nenhuma pasta."
        varMulti(38, 4) = "Aucune modification n'a été apportée à aucun dossier."
        varMulti(38, 5) = "Es wurden keine Änderungen an Ordnern vorgenommen."

        'Please close Pro Technician for Windows and all other applications before running this tool again.
        varMulti(39, 0) = "Please close Pro Technician for Windows and all other applications before running this tool again."
        ' Every column on this row names the product, so renaming it means editing all six cells.
        varMulti(39, 1) = "Cierre Pro Technician para Windows, cierre todas las aplicaciones y vuelva a ejecutar el programa."
        varMulti(39, 2) = "Chiudi Pro Technician per Windows, chiudi tutte le applicazioni e riavvia il programma."
        varMulti(39, 3) = "Feche o Pro Technician para Windows, feche todos os aplicativos e execute o programa novamente."
        varMulti(39, 4) = "Fermez Pro Technician pour Windows, fermez toutes les applications et relancez le programme."
        varMulti(39, 5) = "Schließen Sie Pro Technician für Windows und alle anderen Anwendungen, bevor Sie das Programm erneut ausführen."

        'Attention!
        varMulti(40, 0) = "Attention!"
        varMulti(40, 1) = "¡Atención!"
        varMulti(40, 2) = "Attenzione!"
        varMulti(40, 3) = "Atenção!"
        varMulti(40, 4) = "Attention !"
        varMulti(40, 5) = "Achtung!"

        'Please select at least one option...
        varMulti(41, 0) = "Please select at least one option..."
        ' Row 41 asks for a selection and row 49 describes the Yes / No buttons; both are full
        ' prompts rather than labels.
        varMulti(41, 1) = "Por favor, seleccione al menos una opción..."
        varMulti(41, 2) = "Seleziona almeno un'opzione..."
        varMulti(41, 3) = "Selecione pelo menos uma opção..."
        varMulti(41, 4) = "Veuillez sélectionner au moins une option..."
        varMulti(41, 5) = "Bitte wählen Sie mindestens eine Option aus..."

        'Select the directory where log files will be stored:
        varMulti(42, 0) = "Select the directory where log files will be stored:"
        varMulti(42, 1) = "Seleccione el directorio donde se almacenarán los archivos de registro:"
        varMulti(42, 2) = "Selezionare la directory in cui verranno archiviati i file di log:"
        varMulti(42, 3) = "Selecione o diretório onde os arquivos de log serão armazenados:"
        varMulti(42, 4) = "Sélectionnez le répertoire où les fichiers journaux seront stockés :"
        varMulti(42, 5) = "Wählen Sie das Verzeichnis aus, in dem die Protokolldateien gespeichert werden sollen:"

        'Save as...
        varMulti(43, 0) = "Save as..."
        varMulti(43, 1) = "Guardar como..."
        varMulti(43, 2) = "Salva con nome..."
        varMulti(43, 3) = "Salvar como..."
        varMulti(43, 4) = "Enregistrer sous..."
        varMulti(43, 5) = "Speichern unter..."

        'The file: 
        varMulti(44, 0) = "The file: "
        ' Row 44 ends in ": " to take a file name, and row 45 opens mid-sentence with "Exists" in
        ' several columns, so it reads as the continuation after that name. Example: varMulti(44,
        ' 0), then a name, a space and varMulti(45, 0) give "The file: x Exists, do you want to
        ' overwrite the existing file?".
        varMulti(44, 1) = "El archivo: "
        varMulti(44, 2) = "Il file: "
        varMulti(44, 3) = "O arquivo: "
        varMulti(44, 4) = "Le fichier : "
        varMulti(44, 5) = "Die Datei: "

        'Exists, do you want to overwrite the existing file?
        varMulti(45, 0) = "Exists, do you want to overwrite the existing file?"
        varMulti(45, 1) = "Existe, ¿desea sobrescribir el archivo existente?"
        varMulti(45, 2) = "Esiste già, desideri sovrascrivere il file?"
        varMulti(45, 3) = "Já existe, deseja substituir o arquivo existente?"
        varMulti(45, 4) = "Il existe déjà, souhaitez-vous écraser le fichier existant ?"
        varMulti(45, 5) = "Die Datei existiert bereits. Möchten Sie sie überschreiben?"

        'Completed
        varMulti(46, 0) = "Completed"
        varMulti(46, 1) = "Completado"
        varMulti(46, 2) = "Completato"
        varMulti(46, 3) = "Concluído"
        varMulti(46, 4) = "Terminé"
        varMulti(46, 5) = "Abgeschlossen"


        'All your previous results will be lost if you haven't saved them yet.
        varMulti(47, 0) = "All your previous results will be lost if you haven't saved them yet."
        ' Row 47 is preceded by an extra blank line only; its index still follows row 46 without a
        ' gap.
        varMulti(47, 1) = "Se perderán todos los resultados anteriores si aún no los ha guardado."
        varMulti(47, 2) = "Tutti i risultati precedenti andranno persi se non sono stati ancora salvati."
        varMulti(47, 3) = "Todos os seus resultados anteriores serão perdidos se você ainda não os salvou."
        varMulti(47, 4) = "Tous vos résultats précédents seront perdus si vous ne les avez pas encore enregistrés."
        varMulti(47, 5) = "Alle bisherigen Ergebnisse gehen verloren, wenn Sie sie noch nicht gespeichert haben."

        'Are you sure you want to change your default language?
        varMulti(48, 0) = "Are you sure you want to change your default language?"
        varMulti(48, 1) = "¿Está seguro de que desea cambiar su idioma predeterminado?"
        varMulti(48, 2) = "Sei sicuro di voler cambiare la lingua predefinita?"
        varMulti(48, 3) = "Tem certeza de que deseja alterar seu idioma padrão?"
        varMulti(48, 4) = "Êtes-vous sûr de vouloir modifier votre langue par défaut ?"
        varMulti(48, 5) = "Möchten Sie Ihre Standardsprache wirklich ändern?"

        'Select Yes / No button
        varMulti(49, 0) = "Select Yes / No button"
        varMulti(49, 1) = "Seleccione el botón Sí / No"
        varMulti(49, 2) = "Seleziona il pulsante Sì / No"
        varMulti(49, 3) = "Selecione o botão Sim / Não"
        varMulti(49, 4) = "Sélectionnez le bouton Oui / Non"
        varMulti(49, 5) = "Wählen Sie die Schaltfläche Ja / Nein"

        'Start
        varMulti(50, 0) = "Start"
        varMulti(50, 1) = "Iniciar"
        varMulti(50, 2) = "Avvia"
        varMulti(50, 3) = "Iniciar"
        varMulti(50, 4) = "Démarrer"
        varMulti(50, 5) = "Starten"

        'An error occurred: 
        varMulti(51, 0) = "An error occurred: "
        ' Row 51 ends in ": " so error detail can be appended; row 52 is a complete sentence shown
        ' after it.
        varMulti(51, 1) = "Se produjo un error: "
        varMulti(51, 2) = "Si è verificato un errore: "
        varMulti(51, 3) = "Ocorreu um erro: "
        varMulti(51, 4) = "Une erreur s'est produite : "
        varMulti(51, 5) = "Ein Fehler ist aufgetreten: "

        'Continuing with the next task.
        varMulti(52, 0) = "Continuing with the next task."
        varMulti(52, 1) = "Continuando con la siguiente tarea."
        varMulti(52, 2) = "Continuando con l'attività successiva."
        varMulti(52, 3) = "Continuando com a próxima tarefa."
        varMulti(52, 4) = "Poursuite de la tâche suivante."
        varMulti(52, 5) = "Weiter geht es mit der nächsten Aufgabe."

        'Motherboard S/N: 
        varMulti(53, 0) = "Motherboard S/N: "
        varMulti(53, 1) = "N/S de la placa base: "
        varMulti(53, 2) = "N/S scheda madre: "
        varMulti(53, 3) = "N/S da placa-mãe: "
        varMulti(53, 4) = "N/S de la carte mère : "
        varMulti(53, 5) = "Mainboard-Seriennummer: "

        'Manufacturer: 
        varMulti(54, 0) = "Manufacturer: "
        varMulti(54, 1) = "Fabricante: "
        varMulti(54, 2) = "Produttore: "
        varMulti(54, 3) = "Fabricante: "
        varMulti(54, 4) = "Fabricant : "
        varMulti(54, 5) = "Hersteller: "

        'Your computer may restart several times.
        varMulti(55, 0) = "Your computer may restart several times."
        varMulti(55, 1) = "Su equipo podría reiniciarse varias veces."
        varMulti(55, 2) = "Il computer potrebbe riavviarsi più volte."
        varMulti(55, 3) = "Seu computador pode reiniciar várias vezes."
        varMulti(55, 4) = "Votre ordinateur peut redémarrer plusieurs fois."
        varMulti(55, 5) = "Ihr Computer wird möglicherweise mehrmals neu gestartet."

        'Thanks for your support!
        varMulti(56, 0) = "Thanks for your support!"
        varMulti(56, 1) = "¡Gracias por su apoyo!"
        varMulti(56, 2) = "Grazie per il supporto!"
        varMulti(56, 3) = "Obrigado pelo seu apoio!"
        varMulti(56, 4) = "Merci pour votre soutien !"
        varMulti(56, 5) = "Vielen Dank für Ihre Unterstützung!"

        'Please help us support the project
        varMulti(57, 0) = "Please help us support the project"
        varMulti(57, 1) = "Por favor, ayúdenos a apoyar el proyecto"
        varMulti(57, 2) = "Aiutaci a sostenere il progetto"
        varMulti(57, 3) = "Por favor, ajude-nos a apoiar o projeto"
        varMulti(57, 4) = "Veuillez nous aider à soutenir le projet"
        varMulti(57, 5) = "Bitte helfen Sie uns, das Projekt zu unterstützen"

        'Starts automatically in
        varMulti(58, 0) = "Starts automatically in"
        ' Unlike the labels, this row has neither a colon nor a trailing space, so a count
        ' appended to it needs a separator added by the caller.
        varMulti(58, 1) = "Inicia automáticamente en"
        varMulti(58, 2) = "Si avvia automaticamente tra"
        varMulti(58, 3) = "Inicia automaticamente em"
        varMulti(58, 4) = "Démarre automatiquement dans"
        varMulti(58, 5) = "Startet automatisch in"

        'Wait until 0 to click the button
        varMulti(59, 0) = "Wait until 0 to click the button"
        varMulti(59, 1) = "Espere a que llegue a 0 para hacer clic en el botón"
        varMulti(59, 2) = "Attendi che arrivi a 0 per fare clic"
        varMulti(59, 3) = "Aguarde chegar a 0 para clicar no botão"
        varMulti(59, 4) = "Attendez que le compteur atteigne 0"
        varMulti(59, 5) = "Warten Sie, bis 0 erreicht ist"

        'Thanks for supporting the project!
        varMulti(60, 0) = "Thanks for supporting the project!"
        varMulti(60, 1) = "¡Gracias por apoyar el proyecto!"
        varMulti(60, 2) = "Grazie per aver sostenuto il progetto!"
        varMulti(60, 3) = "Obrigado por apoiar o projeto!"
        varMulti(60, 4) = "Merci d'avoir soutenu le projet !"
        varMulti(60, 5) = "Vielen Dank für die Unterstützung des Projekts!"

        'Accepted
        varMulti(61, 0) = "Accepted   :)"
        ' The three spaces before ":)" are part of the literal in every column and are kept when
        ' the text is shown.
        varMulti(61, 1) = "Aceptado   :)"
        varMulti(61, 2) = "Accettato   :)"
        varMulti(61, 3) = "Aceito   :)"
        varMulti(61, 4) = "Accepté   :)"
        varMulti(61, 5) = "Akzeptiert   :)"

        'License name
        varMulti(62, 0) = "License name cannot be empty"
        ' Rows 62 to 65 are validation messages about license name, key and email input; each is a
        ' full sentence with no trailing space.
        varMulti(62, 1) = "El nombre de la licencia no puede estar vacío"
        varMulti(62, 2) = "Il nome della licenza non può essere vuoto"
        varMulti(62, 3) = "O nome da licença não pode estar vazio"
        varMulti(62, 4) = "Le nom de la licence ne peut pas être vide"
        varMulti(62, 5) = "Der Lizenzname darf nicht leer sein"

        'Key
        varMulti(63, 0) = "Key cannot be empty"
        varMulti(63, 1) = "La clave no puede estar vacía"
        varMulti(63, 2) = "La chiave non può essere vuota"
        varMulti(63, 3) = "A chave não pode estar vazia"
        varMulti(63, 4) = "La clé ne peut pas être vide"
        varMulti(63, 5) = "Der Schlüssel darf nicht leer sein"

        'Invalid key
        varMulti(64, 0) = "Invalid key"
        varMulti(64, 1) = "Clave no válida"
        varMulti(64, 2) = "Chiave non valida"
        varMulti(64, 3) = "Chave inválida"
        varMulti(64, 4) = "Clé non valide"
        varMulti(64, 5) = "Ungültiger Schlüssel"

        'Invalid email
        varMulti(65, 0) = "Email cannot be empty or is invalid"
        varMulti(65, 1) = "El correo electrónico no puede estar vacío o no es válido"
        varMulti(65, 2) = "L'e-mail non può essere vuota o non è valida"
        varMulti(65, 3) = "O e-mail não pode estar vazio ou é inválido"
        varMulti(65, 4) = "L'adresse e-mail ne peut pas être vide ou est invalide"
        varMulti(65, 5) = "Die E-Mail-Adresse darf nicht leer oder ungültig sein"

        'DISM 2 semi-reboot error message
        varMulti(66, 0) = "DISM has already been executed and it is necessary to reboot the PC, you cannot run DISM a second time without rebooting."
        ' Rows 66 and 67 hold the same sentence with only DISM or SFC swapped; a wording change to
        ' one usually needs the same change to the other in all six columns.
        varMulti(66, 1) = "DISM ya se ejecutó y es necesario reiniciar la PC, no puede ejecutar DISM una segunda vez sin haber reiniciado."
        varMulti(66, 2) = "DISM è già stato eseguito ed è necessario riavviare il PC, non è possibile eseguire DISM una seconda volta senza aver riavviato."
        varMulti(66, 3) = "O DISM já foi executado e é necessário reiniciar o PC, não é possível executar o DISM uma segunda vez sem reiniciar."
        varMulti(66, 4) = "DISM a déjà été exécuté et il est nécessaire de redémarrer le PC, vous ne pouvez pas exécuter DISM une seconde fois sans redémarrer."
        varMulti(66, 5) = "DISM wurde bereits ausgeführt und ein Neustart des PCs ist erforderlich; Sie können DISM nicht ohne vorherigen Neustart ein zweites Mal ausführen."

        'SFC 2 semi-reboot error message
        varMulti(67, 0) = "SFC has already been executed and it is necessary to reboot the PC, you cannot run SFC a second time without rebooting."
        varMulti(67, 1) = "SFC ya se ejecutó y es necesario reiniciar la PC, no puede ejecutar SFC una segunda vez sin haber reiniciado."
        varMulti(67, 2) = "SFC è già stato eseguito ed è necessario riavviare il PC, non è possibile eseguire SFC una seconda volta senza aver riavviato."
        varMulti(67, 3) = "O SFC já foi executado e é necessário reiniciar o PC, não é possível executar o SFC uma segunda vez sem reiniciar."
        varMulti(67, 4) = "SFC a déjà été exécuté et il est nécessaire de redémarrer le PC, vous ne pouvez pas exécuter SFC une seconde fois sans redémarrer."
        varMulti(67, 5) = "SFC wurde bereits ausgeführt und ein Neustart des PCs ist erforderlich; Sie können SFC nicht ohne vorherigen Neustart ein zweites Mal ausführen."

        'New version available:
        varMulti(68, 0) = "New version available:"
        ' Rows 68 and 69 end in ":" without a trailing space, unlike the ": " labels earlier, so
        ' text appended after them needs its own space.
        varMulti(68, 1) = "Nueva versión disponible:"
        varMulti(68, 2) = "Nuova versione disponibile:"
        varMulti(68, 3) = "Nova versão disponível:"
        varMulti(68, 4) = "Nouvelle version disponible :"
        varMulti(68, 5) = "Neue Version verfügbar:"

        'Download it from:
        varMulti(69, 0) = "Download it from:"
        varMulti(69, 1) = "Descárguela desde:"
        varMulti(69, 2) = "Scaricalo da:"
        varMulti(69, 3) = "Baixe-o de:"
        varMulti(69, 4) = "Téléchargez-le depuis :"
        varMulti(69, 5) = "Herunterladen von:"

        'No internet connection error message for DISM & SFC
        varMulti(70, 0) = "No internet access, which is required for DISM and SFC to function correctly."
        ' The tool names DISM and SFC appear untranslated in every column.
        varMulti(70, 1) = "No hay acceso a Internet, el cual es requerido para que funcione correctamente DISM y SFC."
        varMulti(70, 2) = "Nessun accesso ad Internet, necessario per il corretto funzionamento di DISM e SFC."
        varMulti(70, 3) = "Sem acesso à Internet, que é necessário para que o DISM e o SFC funcionem corretamente."
        varMulti(70, 4) = "Aucun accès Internet, requis pour que DISM et SFC fonctionnent correctement."
        varMulti(70, 5) = "Kein Internetzugang, der für die ordnungsgemäße Funktion von DISM und SFC erforderlich ist."

        'The process closed unexpectedly or terminated immediately (Exit code: 
        varMulti(71, 0) = "The process closed unexpectedly or terminated immediately (Exit code: "
        ' Row 71 is the last index the first bound allows. Its text stops after an open
        ' parenthesis and "Exit code: ", so the closing parenthesis has to come from whatever is
        ' appended after it.
        varMulti(71, 1) = "El proceso se cerró inesperadamente o finalizó de inmediato (Código de salida: "
        varMulti(71, 2) = "Il processo si è chiuso inaspettatamente o è terminato immediatamente (Codice di uscita: "
        varMulti(71, 3) = "O processo foi fechado inesperadamente ou terminou imediatamente (Código de saída: "
        varMulti(71, 4) = "Le processus s'est fermé de manière inattendue ou s'est terminé immédiatement (Code de sortie : "
        varMulti(71, 5) = "Der Prozess wurde unerwartet geschlossen oder sofort beendet (Exit-Code: "

        ' The function is declared without an As clause, so its result is Object and is always
        ' Nothing; its only effect is filling varMulti.
        Return Nothing
    End Function

End Module
