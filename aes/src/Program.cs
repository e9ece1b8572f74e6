/*
 * Decrypts one file into another from the command line. It checks for at least four arguments,
 * then compares the fourth with the output of Crypto.EncryptString on PASSWORD. Only after both
 * checks pass does it hand the input and output paths to InfoCrypto.DecryptFile.
 */
using System;
using System.Configuration;
using Crypto = WmuxCommonCS.CAESCrypto;
using InfoCrypto = WmuxCommonCS.DesCrypto;

namespace aes
{
    class Program
    {
        private const string USAGE = "Usage: <Input file name> <Output file name> d/e <key> \nFor example:\nInfo.dat Info.ini d <key>\n or\nInfo.ini Info.dat e <key>";
        private const string PASSWORD = "YOUR_PASSWORD_HERE";
        static void Main(string[] args)
        {
            try
            {
                if ((args == null) || (args.Length < 4))
                {
                    Console.WriteLine(USAGE);
                    return;
                }
                // Callers must pass the encrypted form of PASSWORD as the key, while DecryptFile
                // receives the plain PASSWORD.
                if (!args[3].Equals(Crypto.EncryptString(PASSWORD)))
                {
                    Console.WriteLine(USAGE);
                    return;
                }
                Console.WriteLine("Start...");
                // Only "d" is handled here; any other mode value prints the usage text.
                switch (args[2])
                {
                    case "d":
                        Console.WriteLine("Decrypt from " + args[0] + " To " + args[1]);
                        InfoCrypto.DecryptFile(args[0], args[1], PASSWORD);
                        Console.WriteLine("Done...");
                        break;
                    default:
                        Console.WriteLine(USAGE);
                        break;
                }
            }
            catch (Exception ex)
            {
                // Any exception from the checks or decryption is printed with its stack trace
                // rather than escaping Main.
                Console.WriteLine("Error occured {0}, \n trace {1}",ex.Message,ex.StackTrace);
            }
        }
        public static string GetAppSettingsKey(string key)
        {
            // An absent key yields the literal "Not Found", so callers cannot tell it apart from a
            // setting whose value is that text.
            return ConfigurationManager.AppSettings[key] ?? "Not Found";
        }
    }
}
