/* Stands in for the two Windows kernel32 profile calls (GetPrivateProfileString, WritePrivateProfileString) that clsINI imports. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>

/* A Windows path with backslashes names the same file here with slashes. */
static char *FnUnixPath(const char *pPath)
{
    char *strPath = strdup(pPath);
    for (char *p = strPath; *p; p++)
        if (*p == '\\') *p = '/';
    return strPath;
}

static char *FnReadFile(const char *pPath, long *pLen)
{
    char *strPath = FnUnixPath(pPath);
    FILE *f = fopen(strPath, "rb");
    free(strPath);
    *pLen = 0;
    if (!f) return NULL;
    fseek(f, 0, SEEK_END);
    long n = ftell(f);
    fseek(f, 0, SEEK_SET);
    char *strBuf = malloc(n + 1);
    *pLen = (long)fread(strBuf, 1, n, f);
    strBuf[*pLen] = 0;
    fclose(f);
    return strBuf;
}

/* The text between a and b with blanks cut off both ends. */
static void FnTrim(const char **a, const char **b)
{
    while (*a < *b && isspace((unsigned char)**a)) (*a)++;
    while (*b > *a && isspace((unsigned char)(*b)[-1])) (*b)--;
}

static int FnSame(const char *a, const char *b, const char *pName)
{
    return (size_t)(b - a) == strlen(pName) && strncasecmp(a, pName, b - a) == 0;
}

/*
 * Walks the file line by line. Gives the offsets of the section's header line (-1 if none), of the section's
 * end, of the line just past the section's last key line (or its header), of the key's line and the line
 * after it, and of the key's value (lValA to lValB, blanks cut off).
 */
typedef struct { long lSecA, lSecEnd, lAfterLast, lKeyA, lKeyB, lValA, lValB; } Found;

static Found FnFind(const char *pBuf, long lLen, const char *pSection, const char *pKey)
{
    Found r = { -1, -1, -1, -1, -1, -1, -1 };
    int blnIn = 0;
    long i = 0;
    while (i < lLen)
    {
        long lA = i, lB = i;
        while (lB < lLen && pBuf[lB] != '\n') lB++;
        long lNext = lB < lLen ? lB + 1 : lB;
        const char *a = pBuf + lA, *b = pBuf + lB;
        FnTrim(&a, &b);
        if (a < b && *a == '[')
        {
            const char *c = memchr(a, ']', b - a);
            const char *n1 = a + 1, *n2 = c ? c : b;
            FnTrim(&n1, &n2);
            if (blnIn) { r.lSecEnd = lA; blnIn = 0; }
            if (r.lSecA < 0 && FnSame(n1, n2, pSection))
            {
                blnIn = 1;
                r.lSecA = lA;
                r.lAfterLast = lNext;
            }
        }
        else if (blnIn && a < b && *a != ';')
        {
            const char *e = memchr(a, '=', b - a);
            if (e)
            {
                r.lAfterLast = lNext;
                const char *k1 = a, *k2 = e;
                FnTrim(&k1, &k2);
                if (pKey && r.lKeyA < 0 && FnSame(k1, k2, pKey))
                {
                    const char *v1 = e + 1, *v2 = b;
                    FnTrim(&v1, &v2);
                    r.lKeyA = lA;
                    r.lKeyB = lNext;
                    r.lValA = v1 - pBuf;
                    r.lValB = v2 - pBuf;
                }
            }
        }
        i = lNext;
    }
    if (blnIn) r.lSecEnd = lLen;
    return r;
}

int GetPrivateProfileString(const char *section, const char *key, const char *def, char *retVal, int size,
                            const char *filePath)
{
    if (retVal == NULL || size <= 0) return 0;
    long lLen;
    char *strBuf = FnReadFile(filePath, &lLen);
    const char *a = def ? def : "", *b = a + strlen(a);
    if (strBuf && section && key)
    {
        Found r = FnFind(strBuf, lLen, section, key);
        if (r.lKeyA >= 0)
        {
            a = strBuf + r.lValA;
            b = strBuf + r.lValB;
            /* A value in quotes is given without them. */
            if (b - a >= 2 && (*a == '"' || *a == '\'') && b[-1] == *a) { a++; b--; }
        }
    }
    long n = b - a;
    if (n > size - 1) n = size - 1;
    memcpy(retVal, a, n);
    retVal[n] = 0;
    free(strBuf);
    return (int)n;
}

/* A null val removes the key, a null key the whole section. */
long WritePrivateProfileString(const char *section, const char *key, const char *val, const char *filePath)
{
    if (section == NULL || filePath == NULL) return 0;
    long lLen;
    char *strBuf = FnReadFile(filePath, &lLen);
    if (!strBuf) { strBuf = strdup(""); lLen = 0; }
    Found r = FnFind(strBuf, lLen, section, key);

    long lCutA = lLen, lCutB = lLen;
    size_t n = strlen(section) + (key ? strlen(key) : 0) + (val ? strlen(val) : 0) + 8;
    char *strNew = malloc(n);
    strNew[0] = 0;
    if (key == NULL)
    {
        if (r.lSecA >= 0) { lCutA = r.lSecA; lCutB = r.lSecEnd; }
    }
    else if (val == NULL)
    {
        if (r.lKeyA >= 0) { lCutA = r.lKeyA; lCutB = r.lKeyB; }
    }
    else if (r.lKeyA >= 0)
    {
        /* Only the value changes; the line keeps its ending. */
        lCutA = r.lValA;
        lCutB = r.lValB;
        snprintf(strNew, n, "%s", val);
    }
    else if (r.lSecA >= 0)
    {
        lCutA = lCutB = r.lAfterLast;
        snprintf(strNew, n, "%s%s=%s\n", lCutA > 0 && strBuf[lCutA - 1] != '\n' ? "\n" : "", key, val);
    }
    else
    {
        snprintf(strNew, n, "%s[%s]\n%s=%s\n", lLen > 0 && strBuf[lLen - 1] != '\n' ? "\n" : "", section, key, val);
    }

    char *strPath = FnUnixPath(filePath);
    FILE *f = fopen(strPath, "wb");
    free(strPath);
    long lRet = 0;
    if (f)
    {
        fwrite(strBuf, 1, lCutA, f);
        fwrite(strNew, 1, strlen(strNew), f);
        fwrite(strBuf + lCutB, 1, lLen - lCutB, f);
        lRet = fclose(f) == 0;
    }
    free(strNew);
    free(strBuf);
    return lRet;
}
