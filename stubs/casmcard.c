/* Stand-in for casmcard.dll, the Windows driver of the smart-card reader, which these machines
 * lack. Built as libcasmcard.so, which Mono's P/Invoke loads for "casmcard.dll". It has one
 * reader; the card in it is the file named by CASMCARD_CARD: 256 bytes of SLE4442 main memory,
 * then 4 bytes of security memory (error counter, PSC bytes 1 to 3). No variable or no such
 * file: the reader is empty. Only the functions that the program calls are here. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

#define SCARD_E_INVALID_HANDLE      ((int)0x80100003)
#define SCARD_E_INVALID_PARAMETER   ((int)0x80100004)
#define SCARD_E_INSUFFICIENT_BUFFER ((int)0x80100008)
#define SCARD_E_UNKNOWN_READER      ((int)0x80100009)
#define SCARD_E_NO_SMARTCARD        ((int)0x8010000C)
#define SCARD_W_REMOVED_CARD        ((int)0x80100069)
#define SCARD_W_SECURITY_VIOLATION  ((int)0x8010006A)
#define SCARD_W_WRONG_CHV           ((int)0x8010006B)
#define SCARD_W_CHV_BLOCKED         ((int)0x8010006C)
#define SCARD_PROTOCOL_SYNC 0x10

#define READER_NAME "CASTLES EZ100PU 0"
#define MAIN_SIZE 256
#define CARD_SIZE (MAIN_SIZE + 4)
#define ERROR_COUNTER MAIN_SIZE

static int last_handle;      /* contexts and cards are numbered from 1 */
static int card_handle;      /* the card's handle while connected, else 0 */
static int verified;         /* the PSC was presented on this connection */

static int load_card(unsigned char *card)
{
    const char *path = getenv("CASMCARD_CARD");
    FILE *f = path ? fopen(path, "rb") : NULL;
    size_t n = f ? fread(card, 1, CARD_SIZE, f) : 0;
    if (f)
        fclose(f);
    return n == CARD_SIZE;
}

static void save_card(const unsigned char *card)
{
    FILE *f = fopen(getenv("CASMCARD_CARD"), "wb");
    if (f) {
        fwrite(card, 1, CARD_SIZE, f);
        fclose(f);
    }
}

static int connected(int hCard)
{
    return hCard != 0 && hCard == card_handle;
}

/* The connected card, or an error code. */
static int open_card(int hCard, unsigned char *card)
{
    if (!connected(hCard))
        return SCARD_E_INVALID_HANDLE;
    return load_card(card) ? 0 : SCARD_W_REMOVED_CARD;
}

int CasEstablishContext(int dwScope, int pvReserved1, int pvReserved2, int *phContext)
{
    *phContext = ++last_handle;
    return 0;
}

/* The readers as a multi-string: each name NUL-ended, one more NUL closes the list. */
int CasListReadersA(int hContext, const char *mszGroups, char *mszReaders, int *pcchReaders)
{
    static const char readers[] = READER_NAME "\0";
    int needed = sizeof readers;
    int room = *pcchReaders;
    *pcchReaders = needed;
    if (mszReaders == NULL)
        return 0;
    if (room < needed)
        return SCARD_E_INSUFFICIENT_BUFFER;
    memcpy(mszReaders, readers, needed);
    return 0;
}

int CasConnectA(int hContext, const char *szReader, int dwShareMode, int dwPreferredProtocols,
                int *phCard, int *pdwActiveProtocol)
{
    unsigned char card[CARD_SIZE];
    if (strcmp(szReader, READER_NAME) != 0)
        return SCARD_E_UNKNOWN_READER;
    if (!load_card(card))
        return SCARD_E_NO_SMARTCARD;
    card_handle = *phCard = ++last_handle;
    verified = 0;
    *pdwActiveProtocol = SCARD_PROTOCOL_SYNC;
    return 0;
}

int CasDisconnect(int hCard, int dwDisposition)
{
    if (!connected(hCard))
        return SCARD_E_INVALID_HANDLE;
    card_handle = 0;
    verified = 0;
    return 0;
}

/* The error counter keeps a bit a try left (7 is three tries); a wrong PSC clears one. */
int SLE4442_Compare_Verification_Data(int hCard, unsigned char PSC1, unsigned char PSC2,
                                      unsigned char PSC3)
{
    unsigned char card[CARD_SIZE];
    int ret = open_card(hCard, card);
    if (ret != 0)
        return ret;
    if ((card[ERROR_COUNTER] & 7) == 0)
        return SCARD_W_CHV_BLOCKED;
    verified = card[MAIN_SIZE + 1] == PSC1 && card[MAIN_SIZE + 2] == PSC2 &&
               card[MAIN_SIZE + 3] == PSC3;
    card[ERROR_COUNTER] = verified ? 7 : card[ERROR_COUNTER] & (card[ERROR_COUNTER] - 1) & 7;
    save_card(card);
    return verified ? 0 : SCARD_W_WRONG_CHV;
}

static int check_range(int StartAddr, int length)
{
    return StartAddr < 0 || length < 0 || StartAddr + length > MAIN_SIZE ?
           SCARD_E_INVALID_PARAMETER : 0;
}

int SLE4442_Read_Main_Memory(int hCard, unsigned char *RecvBuffer, int StartAddr,
                             int *RecvBufferLength)
{
    unsigned char card[CARD_SIZE];
    int ret = open_card(hCard, card);
    if (ret == 0)
        ret = check_range(StartAddr, *RecvBufferLength);
    if (ret == 0)
        memcpy(RecvBuffer, card + StartAddr, *RecvBufferLength);
    return ret;
}

int SLE4442_Update_Main_Memory(int hCard, const unsigned char *SendBuffer, int StartAddr,
                               int SendBufferLength)
{
    unsigned char card[CARD_SIZE];
    int ret = open_card(hCard, card);
    if (ret == 0 && !verified)
        ret = SCARD_W_SECURITY_VIOLATION;
    if (ret == 0)
        ret = check_range(StartAddr, SendBufferLength);
    if (ret == 0) {
        memcpy(card + StartAddr, SendBuffer, SendBufferLength);
        save_card(card);
    }
    return ret;
}
