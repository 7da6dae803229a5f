/* Stand-in for the device SDK library AT320ComSDK.dll, built as libAT320ComSDK.so: only the
 * function the parts import, written from its callers in this repository. */

/* Reads whether the Fn key is held: no Fn key is held on this desktop. Returns 1 (success). */
int KbdGetFunKey(int *pKey)
{
    *pKey = 0;
    return 1;
}
