/* Stand-in for the Windows Mobile device's coredll.dll, built as libcoredll.so.
   AudioUpdateFromRegistry has nothing to reload here, so it does nothing. */

void AudioUpdateFromRegistry(void)
{
}
