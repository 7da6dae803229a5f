/* Stand-in for the 13.56 MHz RFID reader library CRfid1356Api.dll, built as libCRfid1356Api.so:
 * the functions 020_NRfid1356Api imports that its callers use, and the APDU and Ultralight ones its
 * public methods wrap, written from those callers. The reader and the cards on it (MIFARE,
 * Ultralight, ISO-15693) come from hf-cards.txt in the device data folder, read again at Open
 * when that folder changed; writes, locks and loaded keys stay in memory for the life of the
 * process. Strings arrive as UTF-16 (CharSet.Unicode); a buffer the caller passes to be filled
 * gets NUL-terminated UTF-16 text, shorter than the buffer that caller makes. */
#include <stdint.h>
#include "DeviceData.h"
#include <strings.h>

enum { SUCCESS = 0, INVALID_ARGS = 1, NOT_OPEND = 5, FAILURE = 6 };
enum { MF_BLOCKS = 64, TAG_BLOCKS = 256, MAX_APDU = 16, TEXT = 256, UL_PAGES = 16 };

static int opened, append;
static char folder[PATH_MAX + 1], firmware[64];

static struct {
    int present;
    char uid[TEXT], type[TEXT];
    char key[16][2][33];            /* the card's keys A and B, by sector */
    char loaded[16][2][3][33];      /* the reader's key memory: sector, key type, key set */
    unsigned char block[MF_BLOCKS][16];
    char cmd[MAX_APDU][TEXT], reply[MAX_APDU][64];
    int apdus;
} mf;

static struct {
    int present;
    char uid[TEXT];
    unsigned char page[UL_PAGES][4];
} ul;

static struct {
    int present, blocks, afi, dsfid, afiLocked, dsfidLocked;
    char uid[TEXT];
    unsigned char block[TAG_BLOCKS][4], locked[TAG_BLOCKS];
} tag;

/* The caller's UTF-16 text as ASCII; 0 when it is longer than fits. */
static int text(const uint16_t *s, char *out)
{
    int n = 0;
    while (s && s[n]) {
        if (n == TEXT - 1 || s[n] > 0x7f) return 0;
        out[n] = (char)s[n];
        n++;
    }
    out[n] = 0;
    return 1;
}

/* Writes s into a caller's buffer of size characters, NUL-terminated. */
static void put(uint16_t *buf, const char *s, size_t size)
{
    size_t i;
    for (i = 0; s[i] && i < size - 1; i++) buf[i] = (unsigned char)s[i];
    buf[i] = 0;
}

/* Hex text to bytes; the byte count, or -1 when it is not whole hex bytes. */
static int hex(const char *s, unsigned char *out, int max)
{
    int n = (int)strlen(s), i;
    unsigned int b;
    if (n == 0 || n % 2 || n / 2 > max || strspn(s, "0123456789abcdefABCDEF") != (size_t)n) return -1;
    for (i = 0; i < n / 2; i++) {
        sscanf(s + 2 * i, "%2x", &b);
        out[i] = (unsigned char)b;
    }
    return n / 2;
}

static void tohex(const unsigned char *b, int n, char *out)
{
    int i;
    for (i = 0; i < n; i++) sprintf(out + 2 * i, "%02X", b[i]);
    out[2 * n] = 0;
}

/* A one-byte hex number such as a block ("0A") or a count; -1 when it is not one. */
static int number(const uint16_t *s)
{
    char t[TEXT];
    unsigned char b;
    return text(s, t) && hex(t, &b, 1) == 1 ? b : -1;
}

static void load(const char *dir)
{
    char path[PATH_MAX + 16], line[1024], a[TEXT], b[TEXT], c[TEXT], d[TEXT], e[TEXT];
    unsigned char v[16];
    int n, s, k;
    FILE *f;

    memset(&mf, 0, sizeof mf);
    memset(&tag, 0, sizeof tag);
    memset(&ul, 0, sizeof ul);
    firmware[0] = 0;
    append = 0;
    snprintf(path, sizeof path, "%s/hf-cards.txt", dir);
    if (!(f = fopen(path, "r"))) return;
    while (fgets(line, sizeof line, f)) {
        if (line[0] == '#') continue;
        line[strcspn(line, "\r\n")] = 0;
        n = sscanf(line, "%255s %255s %255s %255s %255s", a, b, c, d, e);
        if (!strcmp(a, "firmware") && n >= 2)
            snprintf(firmware, sizeof firmware, "%s", line + 8 + strspn(line + 8, " \t"));
        else if (!strcmp(a, "mifare") && !strcmp(b, "uid") && n == 3)
            mf.present = 1, snprintf(mf.uid, TEXT, "%s", c);
        else if (!strcmp(a, "mifare") && !strcmp(b, "type") && n == 3)
            snprintf(mf.type, TEXT, "%s", c);
        else if (!strcmp(a, "mifare") && !strcmp(b, "key") && n == 5 && (!strcmp(c, "A") || !strcmp(c, "B")))
            for (s = 0; s < 16; s++) {
                if (!strcmp(d, "*") || s == (int)strtol(d, NULL, 16))
                    snprintf(mf.key[s][c[0] - 'A'], 33, "%.32s", e);
            }
        else if (!strcmp(a, "mifare") && !strcmp(b, "block") && n == 4 && hex(d, v, 16) == 16
                 && (k = (int)strtol(c, NULL, 16)) < MF_BLOCKS)
            memcpy(mf.block[k], v, 16);
        else if (!strcmp(a, "mifare") && !strcmp(b, "apdu") && n == 4 && mf.apdus < MAX_APDU)
            snprintf(mf.cmd[mf.apdus], TEXT, "%s", c), snprintf(mf.reply[mf.apdus++], 64, "%.62s", d);
        else if (!strcmp(a, "ultralight") && !strcmp(b, "uid") && n == 3)
            ul.present = 1, snprintf(ul.uid, TEXT, "%s", c);
        else if (!strcmp(a, "ultralight") && !strcmp(b, "page") && n == 4 && hex(d, v, 4) == 4
                 && (k = (int)strtol(c, NULL, 16)) < UL_PAGES)
            memcpy(ul.page[k], v, 4);
        else if (!strcmp(a, "iso15693") && !strcmp(b, "uid") && n == 3)
            tag.present = 1, snprintf(tag.uid, TEXT, "%s", c);
        else if (!strcmp(a, "iso15693") && !strcmp(b, "blocks") && n == 3)
            tag.blocks = atoi(c) < TAG_BLOCKS ? atoi(c) : TAG_BLOCKS;
        else if (!strcmp(a, "iso15693") && !strcmp(b, "block") && n == 4 && hex(d, v, 4) == 4
                 && (k = (int)strtol(c, NULL, 16)) < TAG_BLOCKS)
            memcpy(tag.block[k], v, 4);
        else if (!strcmp(a, "iso15693") && (!strcmp(b, "afi") || !strcmp(b, "dsfid")) && n == 3 && hex(c, v, 1) == 1)
            *(b[0] == 'a' ? &tag.afi : &tag.dsfid) = v[0];
        else if (!strcmp(a, "iso15693") && !strcmp(b, "lock") && n == 3) {
            if (!strcmp(c, "afi")) tag.afiLocked = 1;
            else if (!strcmp(c, "dsfid")) tag.dsfidLocked = 1;
            else if ((k = (int)strtol(c, NULL, 16)) < TAG_BLOCKS) tag.locked[k] = 1;
        }
    }
    fclose(f);
}

int Rfid1356Open(void)
{
    char dir[PATH_MAX + 1];
    if (opened) return 4; /* already opened */
    DeviceFolder(dir);
    if (strcmp(dir, folder)) {
        load(dir);
        strcpy(folder, dir);
    }
    opened = 1;
    return SUCCESS;
}

int Rfid1356Close(void)
{
    if (!opened) return NOT_OPEND;
    opened = 0;
    return SUCCESS;
}

int Rfid1356IsOpen(void)
{
    return opened;
}

/* Stops the reader's automatic card search; the card functions still switch the field on. */
int Rfid1356AntennaOff(void)
{
    return opened ? SUCCESS : NOT_OPEND;
}

int Rfid1356ReadFirmwareVersion(uint16_t *version)
{
    if (!opened) return NOT_OPEND;
    if (!firmware[0]) return FAILURE;
    put(version, firmware, 64);
    return SUCCESS;
}

int Rfid1356GetAppendCardType(int *enable)
{
    if (!opened) return NOT_OPEND;
    *enable = append;
    return SUCCESS;
}

int Rfid1356SetAppendCardType(int enable)
{
    if (!opened) return NOT_OPEND;
    append = enable != 0;
    return SUCCESS;
}

int Rfid1356MifareReadUid(uint16_t *uid)
{
    char s[2 * TEXT + 1];
    if (!opened) return NOT_OPEND;
    if (!mf.present) return FAILURE;
    snprintf(s, sizeof s, append && mf.type[0] ? "%s %s" : "%s", mf.uid, mf.type);
    put(uid, s, 2048);
    return SUCCESS;
}

/* Checks block, key type and key set; the block number, or -1 with *ret set. */
static int args(const uint16_t *block, const uint16_t *keyType, const uint16_t *keySet, int *type, int *set, int *ret)
{
    char t[TEXT], k[TEXT];
    int b = number(block);
    *ret = INVALID_ARGS;
    if (!opened) *ret = NOT_OPEND, b = -1;
    else if (b < 0 || b >= MF_BLOCKS || !text(keyType, t) || !text(keySet, k) || strlen(t) != 1 || strlen(k) != 1
             || !strchr("AB", t[0]) || !strchr("012", k[0])) b = -1;
    else *type = t[0] - 'A', *set = k[0] - '0';
    return b;
}

/* Opens the block's sector with the key the reader holds for it; the block, or -1 with *ret set. */
static int authenticate(const uint16_t *block, const uint16_t *keyType, const uint16_t *keySet, int *ret)
{
    int type, set, b = args(block, keyType, keySet, &type, &set, ret);
    if (b < 0) return -1;
    *ret = FAILURE;
    if (!mf.present || !mf.loaded[b / 4][type][set][0] || strcasecmp(mf.loaded[b / 4][type][set], mf.key[b / 4][type]))
        return -1;
    *ret = SUCCESS;
    return b;
}

int Rfid1356MifareKeyLoad(const uint16_t *block, const uint16_t *keyType, const uint16_t *keySet, const uint16_t *key)
{
    char k[TEXT];
    unsigned char v[16];
    int type, set, ret, b = args(block, keyType, keySet, &type, &set, &ret);
    if (b < 0) return ret;
    if (!text(key, k) || hex(k, v, 16) < 0) return INVALID_ARGS;
    snprintf(mf.loaded[b / 4][type][set], 33, "%.32s", k);
    return SUCCESS;
}

int Rfid1356MifareReadBlock(const uint16_t *block, const uint16_t *keyType, const uint16_t *keySet, uint16_t *data)
{
    char s[33];
    int ret, b = authenticate(block, keyType, keySet, &ret);
    if (b < 0) return ret;
    tohex(mf.block[b], 16, s);
    put(data, s, 2048);
    return SUCCESS;
}

int Rfid1356MifareWriteBlock(const uint16_t *block, const uint16_t *keyType, const uint16_t *keySet, const uint16_t *data)
{
    char s[TEXT];
    unsigned char v[16];
    int ret, b = authenticate(block, keyType, keySet, &ret);
    if (b < 0) return ret;
    if (!text(data, s) || hex(s, v, 16) != 16) return INVALID_ARGS;
    if (b == 0) return FAILURE; /* the manufacturer block is read-only */
    memcpy(mf.block[b], v, 16);
    return SUCCESS;
}

/* Adds delta to a value block (value, inverted value, value, address bytes). */
static int change(const uint16_t *block, const uint16_t *keyType, const uint16_t *keySet, long long delta)
{
    unsigned char *p;
    int32_t v, nv, v2;
    long long r;
    int ret, b = authenticate(block, keyType, keySet, &ret);
    if (b < 0) return ret;
    p = mf.block[b];
    memcpy(&v, p, 4), memcpy(&nv, p + 4, 4), memcpy(&v2, p + 8, 4);
    if (v != v2 || v != ~nv || p[12] != p[14] || p[13] != p[15] || p[12] != (unsigned char)~p[13]) return FAILURE;
    r = (long long)v + delta;
    if (r < 0 || r > INT32_MAX) return FAILURE;
    v = (int32_t)r, nv = ~v;
    memcpy(p, &v, 4), memcpy(p + 4, &nv, 4), memcpy(p + 8, &v, 4);
    return SUCCESS;
}

int Rfid1356MifareIncrement(const uint16_t *block, const uint16_t *keyType, const uint16_t *keySet, uint32_t value)
{
    return change(block, keyType, keySet, value);
}

int Rfid1356MifareDecrement(const uint16_t *block, const uint16_t *keyType, const uint16_t *keySet, uint32_t value)
{
    return change(block, keyType, keySet, -(long long)value);
}

/* Sends an APDU to the card; its reply (status word 6D00 for a command it does not know). */
int Rfid1356Iso14443APDU_Hx(const uint16_t *send, uint16_t *result)
{
    char s[TEXT];
    unsigned char v[TEXT];
    int i;
    if (!opened) return NOT_OPEND;
    if (!text(send, s) || hex(s, v, TEXT) < 0) return INVALID_ARGS;
    if (!mf.present) return FAILURE;
    for (i = 0; i < mf.apdus && strcasecmp(mf.cmd[i], s); i++)
        ;
    put(result, i < mf.apdus ? mf.reply[i] : "6D00", 64);
    return SUCCESS;
}

/* The standard APDU entry: answered as the Hx one, from the card's lines. */
int Rfid1356Iso14443APDU(const uint16_t *send, uint16_t *result)
{
    return Rfid1356Iso14443APDU_Hx(send, result);
}

/* The Ultralight card whose UID is tagNum: its page number, or -1 with *ret set. */
static int ulPage(const uint16_t *tagNum, const uint16_t *page, int *ret)
{
    char u[TEXT];
    int p = number(page);
    *ret = !opened ? NOT_OPEND : p < 0 || !text(tagNum, u) ? INVALID_ARGS : FAILURE;
    if (*ret == FAILURE && ul.present && !strcasecmp(u, ul.uid) && p < UL_PAGES) *ret = SUCCESS;
    return *ret == SUCCESS ? p : -1;
}

/* Reads count pages (hex) from page on: 8 hex digits a page. */
int Rfid1356MifareUltraReadBlock(const uint16_t *tagNum, const uint16_t *page, const uint16_t *count, uint16_t *data)
{
    char s[UL_PAGES * 8 + 1];
    int ret, p = ulPage(tagNum, page, &ret), n = number(count), i;
    if (p < 0) return ret;
    if (n < 1) return INVALID_ARGS;
    if (p + n > UL_PAGES) return FAILURE;
    for (i = 0; i < n; i++) tohex(ul.page[p + i], 4, s + 8 * i);
    put(data, s, 2048);
    return SUCCESS;
}

/* Writes one page (8 hex digits); pages 00 and 01 (the UID) are read-only. */
int Rfid1356MifareUltraWriteBlock(const uint16_t *tagNum, const uint16_t *page, const uint16_t *data)
{
    char s[TEXT];
    unsigned char v[4];
    int ret, p = ulPage(tagNum, page, &ret);
    if (p < 0) return ret;
    if (!text(data, s) || hex(s, v, 4) != 4) return INVALID_ARGS;
    if (p < 2) return FAILURE;
    memcpy(ul.page[p], v, 4);
    return SUCCESS;
}

int Rfid1356Iso15693ReadUid(uint16_t *uid)
{
    if (!opened) return NOT_OPEND;
    if (!tag.present) return FAILURE;
    put(uid, tag.uid, 2048);
    return SUCCESS;
}

/* The tag's block number, or -1 with *ret set. */
static int tagBlock(const uint16_t *block, int *ret)
{
    int b = number(block);
    *ret = !opened ? NOT_OPEND : b < 0 ? INVALID_ARGS : FAILURE;
    if (!opened || b < 0 || !tag.present || b >= tag.blocks) return -1;
    *ret = SUCCESS;
    return b;
}

int Rfid1356Iso15693ReadBlock(const uint16_t *block, const uint16_t *count, uint16_t *data)
{
    char s[TAG_BLOCKS * 8 + 1];
    int ret, b = tagBlock(block, &ret), n = number(count), i;
    if (b < 0) return ret;
    if (n < 1) return INVALID_ARGS;
    if (b + n > tag.blocks) return FAILURE;
    for (i = 0; i < n; i++) tohex(tag.block[b + i], 4, s + 8 * i);
    put(data, s, 2048);
    return SUCCESS;
}

int Rfid1356Iso15693WriteBlock(const uint16_t *block, const uint16_t *data)
{
    char s[TEXT];
    unsigned char v[4];
    int ret, b = tagBlock(block, &ret);
    if (b < 0) return ret;
    if (!text(data, s) || hex(s, v, 4) != 4) return INVALID_ARGS;
    if (tag.locked[b]) return FAILURE;
    memcpy(tag.block[b], v, 4);
    return SUCCESS;
}

int Rfid1356Iso15693LockBlock(const uint16_t *block)
{
    int ret, b = tagBlock(block, &ret);
    if (b < 0) return ret;
    if (tag.locked[b]) return FAILURE;
    tag.locked[b] = 1;
    return SUCCESS;
}

/* The tag's DSFID into data and its AFI into afi, each two hex digits. */
int Rfid1356Iso15693ReadAfi(uint16_t *data, uint16_t *afi)
{
    char s[3];
    if (!opened) return NOT_OPEND;
    if (!tag.present) return FAILURE;
    sprintf(s, "%02X", tag.dsfid);
    put(data, s, 64);
    sprintf(s, "%02X", tag.afi);
    put(afi, s, 64);
    return SUCCESS;
}

/* Writes one byte (AFI or DSFID) unless it is locked. */
static int setByte(const uint16_t *value, int *field, int locked)
{
    int v = number(value);
    if (!opened) return NOT_OPEND;
    if (v < 0) return INVALID_ARGS;
    if (!tag.present || locked) return FAILURE;
    *field = v;
    return SUCCESS;
}

static int lockByte(int *locked)
{
    if (!opened) return NOT_OPEND;
    if (!tag.present || *locked) return FAILURE;
    *locked = 1;
    return SUCCESS;
}

int Rfid1356Iso15693WriteAfi(const uint16_t *afi)
{
    return setByte(afi, &tag.afi, tag.afiLocked);
}

int Rfid1356Iso15693LockAfi(void)
{
    return lockByte(&tag.afiLocked);
}

int Rfid1356Iso15693WriteDsfid(const uint16_t *dsfid)
{
    return setByte(dsfid, &tag.dsfid, tag.dsfidLocked);
}

int Rfid1356Iso15693LockDsfid(void)
{
    return lockByte(&tag.dsfidLocked);
}
