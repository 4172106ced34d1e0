/* Stand-in for user32's BlockInput on Linux/Mono. No desktop-wide input blocking exists
 * here; it only answers success. The program declares
 *   Declare Function BlockInput Lib "user32" (ByVal fBlock As Long) As Long
 * (VB Long = 64-bit), which Mono resolves to libuser32.so.
 * Build: gcc -shared -fPIC -o libuser32.so user32.c */
long BlockInput(long fBlock)
{
    (void)fBlock;
    return 1;
}
