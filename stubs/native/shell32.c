/* Stand-in for Windows' shell32.dll under Mono: SHGetFolderPath answers the common documents folder with $HOME/Documents.
   Build: gcc -shared -fPIC -o stubs/native/lib/libshell32.so stubs/native/shell32.c */

#include <stdint.h>
#include <stdlib.h>
#include <string.h>

#define CSIDL_COMMON_DOCUMENTS 0x2E
#define MAX_PATH 260
#define S_OK ((int32_t)0)
#define E_FAIL ((int32_t)0x80004005)

/* HRESULT SHGetFolderPath(HWND, int nFolder, HANDLE, DWORD, LPSTR pszPath): pszPath gets at most MAX_PATH chars with the NUL. */
int32_t SHGetFolderPath(void *hwndOwner, int32_t nFolder, void *hToken, int32_t dwFlags, char *pszPath)
{
    static const char suffix[] = "/Documents";
    const char *home = getenv("HOME");
    size_t length;
    (void)hwndOwner; (void)hToken; (void)dwFlags;
    if (nFolder != CSIDL_COMMON_DOCUMENTS || pszPath == 0 || home == 0 || home[0] == '\0')
        return E_FAIL;
    length = strlen(home);
    if (length + sizeof suffix > MAX_PATH)
        return E_FAIL;
    memcpy(pszPath, home, length);
    memcpy(pszPath + length, suffix, sizeof suffix);
    return S_OK;
}
