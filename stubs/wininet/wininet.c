/* Stand-in for the Windows DLL wininet.dll, built as libwininet.so for Mono. It holds only the
   four functions Form1 declares and calls, in the forms of its Declare lines (ANSI strings,
   32-bit integers, BOOL results); handles are small integers. FtpGetFileA hands the real FTP
   transfer to libcurl. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <unistd.h>
#include <curl/curl.h>

#define MAX_HANDLES 64
#define INTERNET_SERVICE_FTP 1
#define INTERNET_DEFAULT_FTP_PORT 21

typedef struct {
    int used;
    int is_connection;
    char *server, *user, *password;
    int port;
} handle_t;

static handle_t handles[MAX_HANDLES];

static int new_handle(void)
{
    for (int i = 1; i < MAX_HANDLES; i++)
        if (!handles[i].used) {
            memset(&handles[i], 0, sizeof handles[i]);
            handles[i].used = 1;
            return i;
        }
    return 0;
}

static handle_t *get(int h)
{
    return h > 0 && h < MAX_HANDLES && handles[h].used ? &handles[h] : NULL;
}

int InternetOpenA(const char *agent, int access_type, const char *proxy, const char *bypass, int flags)
{
    static int curl_ready;
    if (!curl_ready && curl_global_init(CURL_GLOBAL_DEFAULT) != CURLE_OK) return 0;
    curl_ready = 1;
    return new_handle();
}

int InternetConnectA(int session, const char *server, int port, const char *user,
                     const char *password, int service, int flags, int context)
{
    handle_t *s = get(session);
    if (!s || s->is_connection || !server || service != INTERNET_SERVICE_FTP) return 0;
    int h = new_handle();
    if (!h) return 0;
    handles[h].is_connection = 1;
    handles[h].server = strdup(server);
    handles[h].user = strdup(user ? user : "anonymous");
    handles[h].password = strdup(password ? password : "");
    handles[h].port = port ? port : INTERNET_DEFAULT_FTP_PORT;
    return h;
}

int InternetCloseHandle(int h)
{
    handle_t *c = get(h);
    if (!c) return 0;
    free(c->server);
    free(c->user);
    free(c->password);
    memset(c, 0, sizeof *c);
    return 1;
}

int FtpGetFileA(int connection, const char *remote, const char *local, int fail_if_exists,
                int attributes, int flags, int context)
{
    handle_t *c = get(connection);
    if (!c || !c->is_connection || !remote || !local) return 0;
    if (fail_if_exists && access(local, F_OK) == 0) return 0;

    /* A leading slash in the remote name makes the path absolute on the server. */
    char url[2048];
    if (snprintf(url, sizeof url, "ftp://%s:%d/%s", c->server, c->port, remote) >= (int)sizeof url)
        return 0;
    FILE *out = fopen(local, "wb");
    if (!out) return 0;

    CURL *curl = curl_easy_init();
    CURLcode rc = CURLE_FAILED_INIT;
    if (curl) {
        curl_easy_setopt(curl, CURLOPT_URL, url);
        curl_easy_setopt(curl, CURLOPT_USERNAME, c->user);
        curl_easy_setopt(curl, CURLOPT_PASSWORD, c->password);
        curl_easy_setopt(curl, CURLOPT_WRITEDATA, out);
        rc = curl_easy_perform(curl);
        curl_easy_cleanup(curl);
    }
    if (fclose(out) != 0 && rc == CURLE_OK) rc = CURLE_WRITE_ERROR;
    if (rc != CURLE_OK) {
        remove(local);
        return 0;
    }
    return 1;
}
