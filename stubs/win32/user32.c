/* Stand-in for user32's GetDesktopWindow and SetParent, which Mono cannot find off Windows: plain,
 * there is no desktop window to reparent onto. Built to libuser32.so, which Mono finds for
 * "user32.dll". */
void *GetDesktopWindow(void)
{
    return 0;
}

int SetParent(void *child, void *parent)
{
    return 0;
}
