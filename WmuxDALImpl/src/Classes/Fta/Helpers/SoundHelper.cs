/*
 * Plays in.wav or out.wav from the Files folder under the application's base directory. Each
 * method does nothing when its file is absent and logs any exception instead of throwing.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Media;
using WmuxCommonCS;

namespace WmuxDALImpl.Classes.Fta.Helpers
{
    class SoundHelper
    {

        public static void PlayInputSound()
        {
            try
            {
                string audioFilePath = AppDomain.CurrentDomain.BaseDirectory + @"\Files\in.wav";
                if (!File.Exists(audioFilePath))
                    return;

                var player = new SoundPlayer(audioFilePath);

                // SoundPlayer.Play loads and plays the file on another thread, so the call returns
                // without waiting for the sound to end.
                player.Play();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.Message, ex.StackTrace);
            }
        }

        public static void PlayOutputSound()
        {
            try
            {
                string audioFilePath = AppDomain.CurrentDomain.BaseDirectory + @"\Files\out.wav";
                if (!File.Exists(audioFilePath))
                    return;

                SoundPlayer player = new SoundPlayer(audioFilePath);

                player.Play();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.Message, ex.StackTrace);
            }
        }

    }
}
