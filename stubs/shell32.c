/* Stand-in for Shell32.dll's SHChangeNotify (no Windows shell here), built by 001's build into
   libShell32.so where the build is not on Windows: tells nothing and returns. */
void SHChangeNotify(int wEventId, int uFlags, void *dwItem1, void *dwItem2)
{
    (void)wEventId; (void)uFlags; (void)dwItem1; (void)dwItem2;
}
