/*
 * Stand-in for Sekurity.dll, the Windows DLL that decrypts protected .sek documents. It cannot be
 * had here. Mono loads this library (libSekurity.so) for it; like a refusal of the real DLL, it
 * opens nothing: OpenProtectedKES always returns 0.
 */
unsigned char OpenProtectedKES(const unsigned char *SEKFilename, const unsigned char *KESFilename, long Window)
{
    (void)SEKFilename;
    (void)KESFilename;
    (void)Window;
    return 0;
}
