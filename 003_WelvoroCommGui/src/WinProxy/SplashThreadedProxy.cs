/*
 * Gives static access to one shared Splash instance, created lazily on first use, so that a
 * background thread and the proxy reach the same splash screen.
 */
using Welvoro.Comm.Gui.Forms;
using System;

namespace Welvoro.Comm.Gui.WinProxy
{
    public static class SplashThreadedProxy
    {
        /// <summary>
        /// Declared volatile so the unlocked null check in StaticSplash sees an instance published
        /// by another thread.
        /// </summary>
        private static volatile Splash m_instance;
        private static object syncRoot = new Object();

        public static Splash StaticSplash
        {
            get
            {
                if (m_instance == null)
                {
                    lock (syncRoot)
                    {
                        // Checked again under the lock, so two threads that both saw null create
                        // only one Splash.
                        if (m_instance == null)
                            m_instance = new Splash();
                    }
                }

                return m_instance;
            }
        }

        public static void ShowSplashScreen()
        {
            StaticSplash.ShowSplashScreen();
        }

        public static void CloseSplashScreen()
        {
            StaticSplash.CloseSplashScreen();
        }

        public static void SetImage(System.IO.Stream stream)
        {
            StaticSplash.SetImage(stream);
        }

        public static void SetText(int row, int col, string text)
        {
            StaticSplash.SetText(row, col, text);
        }
    }
}
