/*
 * Declares two delegates: a sender-and-EventArgs handler and a single-string handler.
 */
using System;

namespace WmuxCommonCS
{
    #region Delegates
    public delegate void Tick(object sender, EventArgs e);
    public delegate void NotFoundedEventHandler(string value);
    #endregion
}
