Imports System.Net
Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' Stand-in for a machine box (a device, not rebuilt): sends the datagrams given to it to the TRS program and prints
''' what the program sends back to the box's own port.
''' Usage: Boitier.exe host programPort boxPort [waitSeconds]
''' Each line of standard input is one datagram (ASCII), "pause N" waits N seconds. After the input, the box keeps
''' listening waitSeconds (default 5) and stops.
''' </summary>
Module Boitier
    Sub Main(Args As String())
        If Args.Length < 3 Then
            Console.Error.WriteLine("Boitier.exe hote portProgramme portBoitier [attenteSecondes]")
            Environment.Exit(2)
        End If
        Dim Programme As New IPEndPoint(Dns.GetHostAddresses(Args(0))(0), CInt(Args(1)))
        Dim Ecoute As New UdpClient(CInt(Args(2)))
        Dim Reception As New Threading.Thread(
            Sub()
                Dim Emetteur As New IPEndPoint(IPAddress.Any, 0)
                Do
                    Dim Recu As Byte() = Ecoute.Receive(Emetteur)
                    Console.WriteLine(Format(Now, "HH:mm:ss") & " reçu de " & Emetteur.Address.ToString() & " : " & Encoding.ASCII.GetString(Recu))
                Loop
            End Sub)
        Reception.IsBackground = True
        Reception.Start()
        Using Envoi As New UdpClient()
            Dim Ligne As String = Console.ReadLine()
            Do While Ligne IsNot Nothing
                If Ligne.StartsWith("pause ") Then
                    Threading.Thread.Sleep(CInt(Val(Ligne.Substring(6)) * 1000))
                ElseIf Ligne <> "" Then
                    Dim Donnees As Byte() = Encoding.ASCII.GetBytes(Ligne)
                    Envoi.Send(Donnees, Donnees.Length, Programme)
                    Console.WriteLine(Format(Now, "HH:mm:ss") & " envoyé : " & Ligne)
                End If
                Ligne = Console.ReadLine()
            Loop
        End Using
        Threading.Thread.Sleep(CInt(If(Args.Length > 3, Val(Args(3)), 5) * 1000))
    End Sub
End Module
