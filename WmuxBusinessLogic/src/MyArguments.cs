/*
 * Holds a text buffer, a delegate that returns a StringBuilder, and an integer step, all as public
 * mutable fields.
 */
using System;
using System.Text;
using System.Windows.Threading;

namespace WmuxBusinessLogic
{
    internal class MyArguments
    {
        public StringBuilder Data;
        public Func<StringBuilder> CollectDataAssingMethod;
        public int Step;
    }
}
