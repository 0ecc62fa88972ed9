/*
 * Loads two WAV samples from the Sound folder beside the executable, plays them by integer key,
 * and streams one file as background music on a separate background thread. The constructor
 * initializes bass.dll before loading the samples, and Dispose frees the samples, signals the
 * music thread and then releases the library. Music is coordinated through shared fields:
 * PlaySound(string) stores the path and clears the abort flag, soundThread reads both and sets
 * isPlaying, and StopMusic raises the flag and waits a bounded time for the thread.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace BigStretch
{
    /// <summary>
    /// Plays sound effects and background music through bass.dll
    /// </summary>
    public class Audio : IDisposable
    {
        /// <summary>
        /// Written by the caller's thread in PlaySound(string) and StopMusic, and polled by the
        /// music thread once per loop pass to end playback early.
        /// </summary>
        private bool booAbortMusic;
        private System.Threading.Thread musicThread;
        #region Windows32 API

        private const int BASS_POS_BYTE = 0;
        private const uint BASS_DEVICE_DEFAULT = 2;

        [DllImportAttribute(@"bass.dll", EntryPoint = @"BASS_Init", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi, ExactSpelling = true, SetLastError = true)]
        private static extern bool BASS_Init(int device, uint freq, uint flags, IntPtr win, uint clsid);

        [DllImportAttribute(@"bass.dll", EntryPoint = @"BASS_Free", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi, ExactSpelling = true, SetLastError = true)]
        private static extern bool BASS_Free();

        [DllImportAttribute(@"bass.dll", EntryPoint = @"BASS_ChannelStop", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi, ExactSpelling = true, SetLastError = true)]
        private static extern bool BASS_ChannelStop(IntPtr handle);

        [DllImportAttribute(@"bass.dll", EntryPoint = "BASS_ChannelGetLength", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi, ExactSpelling = true, SetLastError = true)]
        private static extern int BASS_ChannelGetLength(IntPtr handle, int mode);

        [DllImportAttribute(@"bass.dll", EntryPoint = "BASS_StreamFree", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi, ExactSpelling = true, SetLastError = true)]
        private static extern bool BASS_StreamFree(IntPtr handle);

        [DllImportAttribute(@"bass.dll", EntryPoint = "BASS_ChannelGetPosition", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi, ExactSpelling = true, SetLastError = true)]
        private static extern int BASS_ChannelGetPosition(IntPtr handle, int mode);

        [DllImportAttribute(@"bass.dll", EntryPoint = "BASS_ChannelPlay", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi, ExactSpelling = true, SetLastError = true)]
        private static extern bool BASS_ChannelPlay(IntPtr handle, bool restart);

        [DllImportAttribute(@"bass.dll", EntryPoint = "BASS_SetVolume", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi, ExactSpelling = true, SetLastError = true)]
        private static extern bool BASS_SetVolume(float volume);

        [DllImportAttribute(@"bass.dll", EntryPoint = "BASS_StreamCreateFile", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi, ExactSpelling = true, SetLastError = true)]
        private static extern IntPtr BASS_StreamCreateFile([MarshalAs(UnmanagedType.Bool)] bool mem, [MarshalAs(UnmanagedType.VBByRefStr)] ref string file, uint offset, uint offsethigh, uint length, uint lengthhigh, uint flags);

        [DllImportAttribute(@"bass.dll", EntryPoint = "BASS_SampleLoad", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi, ExactSpelling = true, SetLastError = true)]
        private static extern IntPtr BASS_SampleLoad([MarshalAs(UnmanagedType.Bool)] bool mem, [MarshalAs(UnmanagedType.VBByRefStr)] ref string file, uint offset, uint offsethigh, uint length, uint max, uint flags);

        [DllImportAttribute(@"bass.dll", EntryPoint = "BASS_SampleFree", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi, ExactSpelling = true, SetLastError = true)]
        private static extern bool BASS_SampleFree(IntPtr handle);

        [DllImportAttribute(@"bass.dll", EntryPoint = "BASS_SampleGetChannel", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi, ExactSpelling = true, SetLastError = true)]
        private static extern IntPtr BASS_SampleGetChannel(IntPtr handle, bool onlynew);

        [DllImportAttribute(@"bass.dll", EntryPoint = "BASS_SampleStop", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi, ExactSpelling = true, SetLastError = true)]
        private static extern bool BASS_SampleStop(IntPtr handle);
        #endregion

        #region var
        /// <summary>
        /// Set by PlaySound(string) before the thread starts; soundThread passes it by ref to
        /// BASS_StreamCreateFile.
        /// </summary>
        private string soundPath;
        /// <summary>
        /// Maps sound keys to sample handles: 1 is Gameover.wav and 2 is LevelUp.wav, as loaded in
        /// the constructor.
        /// </summary>
        private Dictionary<int, IntPtr> dSounds;
        private const string MUSICDIR = "Music";
        private const string SOUNDDIR = "Sound";
        /// <summary>
        /// Only the music thread writes this; callers read it through Playing().
        /// </summary>
        private bool isPlaying;
        #endregion

        public Audio()
        {
            soundPath = "";
            dSounds = new Dictionary<int, IntPtr>();
            isPlaying = false;


            // Must run before the sample loads below; its return value is not checked.
            BASS_Init(-1, 44100, 0, IntPtr.Zero, 0);

            string strSoundPath = String.Format(@"{0}\{1}\{2}", Application.StartupPath, SOUNDDIR, "Gameover.wav");
            // With Application.StartupPath of C:\App, the path is C:\App\Sound\Gameover.wav; the
            // max argument of 5 caps how many copies of this sample can play at once.
            dSounds.Add(1, BASS_SampleLoad(false, ref strSoundPath, 0, 0, 0, 5, 0));

            strSoundPath = String.Format(@"{0}\{1}\{2}", Application.StartupPath, SOUNDDIR, "LevelUp.wav");
            dSounds.Add(2, BASS_SampleLoad(false, ref strSoundPath, 0, 0, 0, 5, 0));

        }

        /// <summary>
        /// Plays a Sound
        /// </summary>
        /// <param name="Key">Key from Enumeration</param>
        public void PlaySound(int Key)
        {
            // An unknown key throws KeyNotFoundException from the dictionary; each call takes a
            // channel from the sample and starts it without restarting.
            BASS_ChannelPlay(BASS_SampleGetChannel(dSounds[Key], false), false);
        }

        /// <summary>
        /// Starts a MP3 File as Background Music
        /// </summary>
        /// <param name="path">Path to MP3</param>
        public void PlaySound(string path)
        {

            soundPath = path;
            // Clearing the flag here keeps an earlier StopMusic from ending the new track as soon
            // as the loop first checks it.
            booAbortMusic = false;
            // Each call starts a new thread and overwrites musicThread, so a thread still playing is no
            // longer reached by StopMusic's Join.
            musicThread = new System.Threading.Thread(soundThread);
            musicThread.Name = "BackgroundMusic";
            musicThread.IsBackground = true;
            musicThread.Start();
        }

        /// <summary>
        /// Stops BG MP3
        /// </summary>

        public void StopMusic()
        {
            booAbortMusic = true;
            if (musicThread != null && musicThread.IsAlive)
            {
                // Waits at most one second and returns even if the thread is still alive; the
                // thread sleeps up to a second between flag checks.
                musicThread.Join(1000);
            }
        }

        public Object Playing()
        {
            // Returns the bool boxed as object, so callers must cast it.
            return isPlaying;
        }

        public void Dispose()
        {
            foreach (KeyValuePair<int, IntPtr> kvp in dSounds)
            {
                BASS_SampleFree(kvp.Value);
            }


            // Samples are freed first, then the music thread is signalled, and BASS_Free runs last
            // so no library call follows it from this method.
            StopMusic();
            BASS_Free();
        }

        /// <summary>
        /// Soundthread for background music
        /// </summary>

        #region Threads/Tasks
        private void soundThread()
        {
            // A zero handle means the stream could not be created; playback is then skipped but
            // the cleanup calls at the end still run.
            IntPtr handle = BASS_StreamCreateFile(false, ref soundPath, 0, 0, 0, 0, 0);

            // Length and position are both in bytes (BASS_POS_BYTE), not milliseconds, and are truncated
            // to int.
            long totalbytes = BASS_ChannelGetLength(handle, BASS_POS_BYTE);

            if (handle != IntPtr.Zero)
            {
                //Set Sound to 50%
                BASS_SetVolume(0.50f);
                BASS_ChannelPlay(handle, false);


                // Ends when the position reaches the total length or the abort flag is set; the
                // position is checked once per second.
                while (BASS_ChannelGetPosition(handle, BASS_POS_BYTE) != totalbytes && !booAbortMusic)
                {
                    System.Threading.Thread.Sleep(1000);
                    isPlaying = true;

                }
            }
            // Reached on normal end, on abort and when the stream failed to open, so isPlaying
            // always returns to false when the thread finishes.
            isPlaying = false;
            BASS_StreamFree(handle);
            BASS_ChannelStop(handle);

        }
        #endregion
    }
}
