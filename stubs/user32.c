/* Plain stand-in for user32 under Mono: built as libuser32.so, it keeps a keyboard state table
   for the two functions that CalBase's Tools module declares. No real key is pressed. */

static unsigned char down[256];

/* Flag 2 (KEYEVENTF_KEYUP) lets the key up; any other event puts it down. */
short keybd_event(unsigned char vk, unsigned char scan, int flags, int extra)
{
    down[vk] = (flags & 2) == 0;
    return 0;
}

/* Bit 128 is set while the key is down. */
short GetKeyState(int vk)
{
    return down[vk & 255] ? 128 : 0;
}
