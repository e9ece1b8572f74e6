using System;
using System.Net.Sockets;



namespace WmuxDALCommon.Common
{
    /// <summary>
    /// Console tool that logs in over telnet and relays lines between the console and the unit.
    /// </summary>
    class Program
    {
        static void Main(string[] args)
        {
            // The unit, user and password come from App.config or the command line (RelaySettings).
            RelaySettings.Load(args);
            TelnetConnection tc = new TelnetConnection(RelaySettings.Host, RelaySettings.Port);
            
            String user = RelaySettings.User;
            String pass = RelaySettings.Password;


            // The last argument is passed to Login as is.
            string s = tc.Login(user,pass,100);
            Console.Write(s);
            //make sure password is valid
            string prompt = s.TrimEnd(); //Do not erase, for some reason it needed to be done in 2 stages
            // Takes the last character of the trimmed reply as the prompt; a reply of only
            // whitespace makes the index negative and throws.
            prompt = s.Substring(prompt.Length - 1, 1); 
          
            // A prompt ending other than "$" or ">" is treated as a failed login.
            if (prompt != "$" && prompt != ">")
                throw new Exception("Connection failed");
            //while connected
            s = "";
            // Loop ends on disconnect or when the user types "exit", which is still sent first.
            while (tc.IsConnected && s.Trim()!="exit")
            {
                Console.Write(tc.Read());
                s = Console.ReadLine();
                tc.WriteLine(s);
            Console.Write(tc.Read()); 
            }
            Console.WriteLine("***DISCONNECTED");
            Console.ReadLine();
        }
    }
}
