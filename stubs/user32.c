/* Stand-in for user32.dll's DestroyIcon, which frmMain calls after each redraw of the usage icon.
 * Under Mono, Bitmap.GetHicon hands out a libgdiplus image as the icon handle, so releasing it
 * is GdipDisposeImage. Built as libuser32.so; Mono finds user32.dll by that file name on
 * LD_LIBRARY_PATH. Nonzero on success, zero on failure. */
int GdipDisposeImage(void *image);

int DestroyIcon(void *hIcon)
{
    return GdipDisposeImage(hIcon) == 0;
}
