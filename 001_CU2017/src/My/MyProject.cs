namespace CU2017.My
{
    /// <summary>
    /// The default form instances that the code converted from Visual Basic reaches through
    /// My.MyProject.Forms; a disposed form is made anew on next use.
    /// </summary>
    internal static class MyProject
    {
        internal static class Forms
        {
            private static frmRicerca _frmRicerca;

            public static frmRicerca frmRicerca
            {
                get
                {
                    if (_frmRicerca == null || _frmRicerca.IsDisposed)
                        _frmRicerca = new frmRicerca();
                    return _frmRicerca;
                }
            }
        }
    }
}
