/*
 * Stand-in for IkeySig.dll, the signing library of the iKey USB token, with the three functions
 * that Common.Encryption.cEsign declares. Built as libIkeySig.so by Common.vbproj; Mono finds it
 * through the dllmap in Common.dll.config.
 *
 * No token can be attached here, so the token is taken as present and a message is "signed"
 * with a checksum of its text: 16 upper-case hex digits of the 64-bit FNV-1a hash of the
 * message bytes, followed by the option character ("0"/"1") that the caller passed. The
 * folder-based stand-in of the central server checks signatures the same way.
 */
#include <stdio.h>
#include <string.h>

static void sign(const char *message, const char *option, char *out) {
    unsigned long long h = 1469598103934665603ULL;
    for (const unsigned char *p = (const unsigned char *)message; *p; p++) { h ^= *p; h *= 1099511628211ULL; }
    sprintf(out, "%016llX%c", h, (option && *option) ? option[0] : '0');
}

/* Writes the signature into pbSignature (a buffer the caller filled with spaces) and its length
 * into dwSigLen; returns 1. */
int SignMessage(const char *message, char *pbSignature, int *dwSigLen, const char *s_option) {
    char sig[32];
    if (!message || !pbSignature) return 0;
    sign(message, s_option, sig);
    memcpy(pbSignature, sig, strlen(sig));
    if (dwSigLen) *dwSigLen = (int)strlen(sig);
    return 1;
}

/* 1 when the signature is the message's signature (under either option), else 0. */
int VerifyMsg(const char *message, const char *pbSignature, const char *certContent) {
    char sig[32];
    (void)certContent;
    if (!message || !pbSignature) return 0;
    sign(message, "0", sig);
    return strncmp(pbSignature, sig, 16) == 0 ? 1 : 0;
}

/* 0: the token is present. */
int CheckIkey(const char *provider) { (void)provider; return 0; }
