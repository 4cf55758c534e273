/*
 * Runs two U1EPA device servers on the loopback address, one over TCP and one over UDP, hands
 * every received message to Print, and stops both once Enter is pressed. The first two arguments
 * give the TCP and UDP ports, else 5000 and 5001; int.Parse throws on text that is not a number.
 */
using System;
using System.Net;
using Cydatro.AVLS.GHost.CommBase;
using Cydatro.AVLS.GHost.Connection;
using Cydatro.AVLS.GHost.DeviceComm;
using Cydatro.AVLS.GHost.DeviceComm.U1EPA;
using Cydatro.AVLS.GHost.DeviceMsgParser;

// Serves U1EPA trackers on 127.0.0.1 over TCP and UDP and prints every message they send.
// Usage: mono U1EPAHost.exe [tcp-port] [udp-port]
class Program
{
    static void Main(string[] args)
    {
        int tcpPort = args.Length > 0 ? int.Parse(args[0]) : 5000;
        int udpPort = args.Length > 1 ? int.Parse(args[1]) : 5001;

        TU1EPA_DeviceComm tcp = new TU1EPA_DeviceComm(EConnectionType.tcp);
        TU1EPA_DeviceComm udp = new TU1EPA_DeviceComm(EConnectionType.udp);
        tcp.HostSet(new THostSetting_TCP(IPAddress.Loopback, tcpPort));
        udp.HostSet(new THostSetting_UDP(IPAddress.Loopback, udpPort));
        foreach (TU1EPA_DeviceComm comm in new[] { tcp, udp })
        {
            // Subscribing before Start means no message can arrive before Print is attached.
            comm.ReceiveMsgHandler += Print;
            if (!comm.Start())
            {
                Console.WriteLine("cannot listen on a port");
                return;
            }
        }
        Console.WriteLine("listening: tcp 127.0.0.1:{0}, udp 127.0.0.1:{1}; Enter stops", tcpPort, udpPort);
        Console.ReadLine();
        tcp.Stop();
        udp.Stop();
    }

    static void Print(TBaseMsg msg, TDeviceNode node)
    {
        Console.WriteLine("{0} from {1}: {2}", msg.GetType().Name, node.UnitID, msg.DataToString());
    }
}
