// Stand-in for the Windows calls of ScreenTransfer (kernel32's execution state and the screen
// saver, the multimedia timer period, user32's display size and the cursor position). The display
// and cursor come from Windows Forms, which serves them under Mono; the screen saver and the power
// and timer settings have no counterpart here and are left as they are.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace ScreenTransfer
{
    public static class ScreenSaver
    {
        [Flags]
        public enum EXECUTION_STATE : uint
        {
            ES_SYSTEM_REQUIRED = 1,
            ES_DISPLAY_REQUIRED = 2,
            ES_CONTINUOUS = 4
        }

        private static EXECUTION_STATE sState = EXECUTION_STATE.ES_CONTINUOUS;

        /// <summary>No screen saver is driven from here, so none is ever running.</summary>
        public static bool IsScreenSaverActive()
        {
            return false;
        }

        public static void KillScreenSaver()
        {
        }

        /// <summary>Keeps the state asked for and returns the one before.</summary>
        public static EXECUTION_STATE SetThreadExecutionState(EXECUTION_STATE aState)
        {
            EXECUTION_STATE previous = sState;
            sState = aState;
            return previous;
        }
    }

    public static class TimerNative
    {
        /// <summary>The sleep granularity in milliseconds: the system timer here already has 1 ms.</summary>
        public static uint SetMinimumPeriod()
        {
            return 1;
        }

        public static void EndMinimumPeriod()
        {
        }
    }

    public static class User32
    {
        public static Rectangle GetPrimaryDisplayRect()
        {
            return Screen.PrimaryScreen.Bounds;
        }
    }

    public static class GDINative
    {
        public static class Capture
        {
            /// <summary>The cursor position in screen coordinates.</summary>
            public static void CaptureCursor(ref int x, ref int y)
            {
                Point position = Cursor.Position;
                x = position.X;
                y = position.Y;
            }
        }
    }
}
