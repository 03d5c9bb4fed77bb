/*
 * Stand-in for the Windows sound device layer (winmm.dll), for running the program under Mono
 * on a machine without a sound card. It is not a sound driver: it offers two output devices and
 * one input device, with only the waveOut and waveIn calls that NAudio 1.10.0 makes.
 *
 * Each output device writes what it plays, in the format it was opened with, to waveout1.wav or
 * waveout2.wav, and the input device reads the sample data of wavein1.wav (silence when there is
 * none or it has ended), both in the folder named by TON2_AUDIO_DIR (the working folder when
 * unset). Buffers are played and recorded in real time, and a done buffer is reported the way the
 * device was opened: a function call, an event set, or a message posted to a window, the last two
 * through Mono's embedding API.
 *
 * Build: gcc -shared -fPIC -o libwinmm.so winmm.c -lpthread, then put its folder on
 * LD_LIBRARY_PATH, where Mono finds it for DllImport("winmm.dll").
 */
#include <dlfcn.h>
#include <pthread.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <time.h>
#include <unistd.h>

#define MMSYSERR_NOERROR 0
#define MMSYSERR_BADDEVICEID 2
#define MMSYSERR_INVALHANDLE 5
#define WHDR_DONE 0x01
#define WHDR_PREPARED 0x02
#define WHDR_INQUEUE 0x10
#define CALLBACK_TYPEMASK 0x70000
#define CALLBACK_WINDOW 0x10000
#define CALLBACK_FUNCTION 0x30000
#define CALLBACK_EVENT 0x50000
#define MM_WOM_DONE 0x3BD
#define MM_WIM_DATA 0x3C0
#define OUTPUT_DEVICES 2
#define INPUT_DEVICES 1

typedef struct wavehdr {
  char *lpData;
  uint32_t dwBufferLength;
  uint32_t dwBytesRecorded;
  void *dwUser;
  uint32_t dwFlags;
  uint32_t dwLoops;
  struct wavehdr *lpNext;
  void *reserved;
} WAVEHDR;

#pragma pack(push, 2)
typedef struct {
  uint16_t wFormatTag;
  uint16_t nChannels;
  uint32_t nSamplesPerSec;
  uint32_t nAvgBytesPerSec;
  uint16_t nBlockAlign;
  uint16_t wBitsPerSample;
  uint16_t cbSize;
} WAVEFORMATEX;
#pragma pack(pop)

typedef void (*WaveCallback)(void *handle, uint32_t message, void *instance, WAVEHDR *header, void *reserved);

typedef struct {
  int input;
  unsigned char format[64]; /* the WAVEFORMATEX and its extra bytes */
  uint32_t format_size;
  uint32_t flags;
  void *callback;
  void *instance;
  void *domain;             /* the application domain that opened the device */
  uint32_t volume;
  FILE *file;               /* output: the WAV being written; input: the WAV being read */
  uint32_t data_bytes;      /* output: bytes written so far; input: bytes left to read */
  WAVEHDR *head, *tail;     /* the queue, linked through lpNext */
  uint32_t head_bytes;      /* bytes of the head buffer already played or recorded */
  int running;              /* output: not paused; input: started */
  int closing;
  int alive;                /* while the device's thread runs */
  pthread_cond_t ended;
  double owed;              /* bytes of play or record time not yet spent */
  pthread_mutex_t lock;
} Device;

#define FORMAT(d) ((WAVEFORMATEX *)(d)->format)

/* ---- Mono's embedding API, for events and window messages ---- */

static struct {
  void *(*domain_get)(void);
  void (*thread_create)(void *, void *(*)(void *), void *);
  void *(*thread_current)(void);
  void *(*enter_gc_safe_region)(void **);
  void (*exit_gc_safe_region)(void *, void **);
  void *(*get_corlib)(void);
  void *(*image_loaded)(const char *);
  void *(*class_from_name)(void *, const char *, const char *);
  void *(*class_get_method_from_name)(void *, const char *, int);
  void *(*runtime_invoke)(void *, void *, void **, void **);
} mono;
static pthread_once_t mono_once = PTHREAD_ONCE_INIT;

static void mono_load(void) {
  mono.domain_get = dlsym(RTLD_DEFAULT, "mono_domain_get");
  mono.thread_create = dlsym(RTLD_DEFAULT, "mono_thread_create");
  mono.thread_current = dlsym(RTLD_DEFAULT, "mono_thread_current");
  mono.enter_gc_safe_region = dlsym(RTLD_DEFAULT, "mono_threads_enter_gc_safe_region");
  mono.exit_gc_safe_region = dlsym(RTLD_DEFAULT, "mono_threads_exit_gc_safe_region");
  mono.get_corlib = dlsym(RTLD_DEFAULT, "mono_get_corlib");
  mono.image_loaded = dlsym(RTLD_DEFAULT, "mono_image_loaded");
  mono.class_from_name = dlsym(RTLD_DEFAULT, "mono_class_from_name");
  mono.class_get_method_from_name = dlsym(RTLD_DEFAULT, "mono_class_get_method_from_name");
  mono.runtime_invoke = dlsym(RTLD_DEFAULT, "mono_runtime_invoke");
}

static void *mono_method(void *image, const char *name_space, const char *class_name, const char *name, int argc) {
  void *klass = image ? mono.class_from_name(image, name_space, class_name) : NULL;
  return klass ? mono.class_get_method_from_name(klass, name, argc) : NULL;
}

/* Calls a static method in the calling thread's application domain; assembly NULL means mscorlib. */
static void mono_call(Device *d, const char *assembly, const char *name_space, const char *class_name,
                      const char *method_name, int argc, void **args) {
  void *method, *exception = NULL;
  if (!d->domain) return;
  method = mono_method(assembly ? mono.image_loaded(assembly) : mono.get_corlib(), name_space, class_name, method_name, argc);
  if (method) mono.runtime_invoke(method, NULL, args, &exception);
}

/* ---- Done buffers ---- */

static void finish(Device *d, WAVEHDR *h) {
  int32_t message = d->input ? MM_WIM_DATA : MM_WOM_DONE;
  void *handle = d;
  h->dwFlags = (h->dwFlags & ~WHDR_INQUEUE) | WHDR_DONE;
  switch (d->flags & CALLBACK_TYPEMASK) {
  case CALLBACK_FUNCTION:
    ((WaveCallback)d->callback)(d, message, d->instance, h, NULL);
    break;
  case CALLBACK_EVENT: {
    void *args[] = { &d->callback };
    mono_call(d, NULL, "System.Threading", "NativeEventCalls", "SetEvent_internal", 1, args);
    break;
  }
  case CALLBACK_WINDOW: {
    void *args[] = { &d->callback, &message, &handle, &h };
    mono_call(d, "System.Windows.Forms", "System.Windows.Forms", "XplatUI", "PostMessage", 4, args);
    break;
  }
  }
}

/* Takes the head of the queue off; the caller holds the lock. */
static WAVEHDR *pop(Device *d) {
  WAVEHDR *h = d->head;
  h->dwBytesRecorded = d->head_bytes;
  d->head = h->lpNext;
  if (!d->head) d->tail = NULL;
  d->head_bytes = 0;
  return h;
}

/* Returns every queued buffer, or only a partly recorded head when all is 0. */
static uint32_t give_back(Device *d, int all) {
  WAVEHDR *list = NULL, **end = &list, *h;
  pthread_mutex_lock(&d->lock);
  while (d->head && (all || d->head_bytes > 0)) {
    h = pop(d);
    h->lpNext = NULL;
    *end = h;
    end = &h->lpNext;
    if (!all) break;
  }
  d->running = !d->input;
  d->owed = 0;
  pthread_mutex_unlock(&d->lock);
  while (list) {
    h = list;
    list = h->lpNext;
    finish(d, h);
  }
  return MMSYSERR_NOERROR;
}

/* ---- Moving the data ---- */

static void write_wav_header(Device *d) {
  uint32_t fmt_size = FORMAT(d)->wFormatTag == 1 ? 16 : d->format_size;
  uint32_t riff_size = 4 + 8 + fmt_size + 8 + d->data_bytes;
  fseek(d->file, 0, SEEK_SET);
  fwrite("RIFF", 1, 4, d->file);
  fwrite(&riff_size, 4, 1, d->file);
  fwrite("WAVEfmt ", 1, 8, d->file);
  fwrite(&fmt_size, 4, 1, d->file);
  fwrite(d->format, 1, fmt_size, d->file);
  fwrite("data", 1, 4, d->file);
  fwrite(&d->data_bytes, 4, 1, d->file);
  fseek(d->file, 0, SEEK_END);
  fflush(d->file);
}

/* Output: appends the played bytes to the WAV. Input: fills them from the source WAV. */
static void transfer(Device *d, char *data, uint32_t n) {
  if (!d->input) {
    if (!d->file) return;
    fwrite(data, 1, n, d->file);
    d->data_bytes += n;
    write_wav_header(d);
    return;
  }
  uint32_t got = 0;
  if (d->file) {
    got = (uint32_t)fread(data, 1, n < d->data_bytes ? n : d->data_bytes, d->file);
    d->data_bytes -= got;
  }
  memset(data + got, 0, n - got);
}

/* Finds the data chunk of a WAV file and leaves the file there. */
static int seek_wav_data(FILE *f, uint32_t *size) {
  char id[4];
  uint32_t chunk;
  if (fseek(f, 12, SEEK_SET) != 0) return 0;
  while (fread(id, 1, 4, f) == 4 && fread(&chunk, 4, 1, f) == 1) {
    if (memcmp(id, "data", 4) == 0) {
      *size = chunk;
      return 1;
    }
    if (fseek(f, chunk + (chunk & 1), SEEK_CUR) != 0) return 0;
  }
  return 0;
}

static double now_seconds(void) {
  struct timespec t;
  clock_gettime(CLOCK_MONOTONIC, &t);
  return t.tv_sec + t.tv_nsec / 1e9;
}

/* Runs when the device's thread ends, also when the runtime ends it at the program's end. */
static void thread_ended(void *arg) {
  Device *d = arg;
  pthread_mutex_lock(&d->lock);
  d->alive = 0;
  pthread_cond_signal(&d->ended);
  pthread_mutex_unlock(&d->lock);
}

/* The device's clock: each pass spends the time since the last on the head of the queue.
   Under Mono it runs on a background thread of the domain that opened the device, so that it can
   set events and post messages there. Between those calls it stays in a GC-safe region, so that
   the garbage collector never waits for it, and once a pass it calls Thread.Yield, where the
   runtime can abort it, as it does to background threads at the program's end. */
static void *run(void *arg) {
  Device *d = arg;
  double last = now_seconds(), now;
  uint32_t align = FORMAT(d)->nBlockAlign ? FORMAT(d)->nBlockAlign : 1, n, k;
  WAVEHDR *h;
  uint8_t background = 1;
  void *background_args[] = { &background }, *exception = NULL, *method, *yield = NULL, *cookie = NULL, *stackdata;
  if (d->domain) {
    method = mono_method(mono.get_corlib(), "System.Threading", "Thread", "set_IsBackground", 1);
    if (method) mono.runtime_invoke(method, mono.thread_current(), background_args, &exception);
    yield = mono_method(mono.get_corlib(), "System.Threading", "Thread", "Yield", 0);
    cookie = mono.enter_gc_safe_region(&stackdata);
  }
  pthread_cleanup_push(thread_ended, d);
  pthread_mutex_lock(&d->lock);
  while (!d->closing) {
    now = now_seconds();
    if (d->running && d->head) {
      d->owed += (now - last) * FORMAT(d)->nAvgBytesPerSec;
      n = (uint32_t)(d->owed / align) * align;
      d->owed -= n;
      while (n > 0 && d->head) {
        h = d->head;
        k = h->dwBufferLength - d->head_bytes;
        if (k > n) k = n;
        transfer(d, h->lpData + d->head_bytes, k);
        d->head_bytes += k;
        n -= k;
        if (d->head_bytes >= h->dwBufferLength) {
          h = pop(d);
          pthread_mutex_unlock(&d->lock);
          finish(d, h);
          pthread_mutex_lock(&d->lock);
        }
      }
    } else {
      d->owed = 0;
    }
    last = now;
    pthread_mutex_unlock(&d->lock);
    usleep(5000);
    exception = NULL;
    if (yield) mono.runtime_invoke(yield, NULL, NULL, &exception);
    pthread_mutex_lock(&d->lock);
    if (exception) break;
  }
  pthread_mutex_unlock(&d->lock);
  pthread_cleanup_pop(1);
  if (yield) mono.exit_gc_safe_region(cookie, &stackdata);
  return NULL;
}

/* ---- Opening and closing ---- */

static uint32_t open_device(void **handle, intptr_t id, const WAVEFORMATEX *format, void *callback,
                            void *instance, uint32_t flags, int input) {
  const char *dir = getenv("TON2_AUDIO_DIR");
  char path[4096];
  Device *d;
  pthread_t thread;
  if (id == -1) id = 0;
  if (id < 0 || id >= (input ? INPUT_DEVICES : OUTPUT_DEVICES)) return MMSYSERR_BADDEVICEID;
  d = calloc(1, sizeof(Device));
  d->input = input;
  d->format_size = format->wFormatTag == 1 ? 16 : 18 + format->cbSize;
  if (d->format_size > sizeof(d->format)) d->format_size = sizeof(d->format);
  memcpy(d->format, format, d->format_size < 18 ? 18 : d->format_size);
  d->callback = callback;
  d->instance = instance;
  d->flags = flags;
  pthread_once(&mono_once, mono_load);
  if (mono.runtime_invoke) d->domain = mono.domain_get();
  d->volume = 0xFFFFFFFF;
  d->running = !input;
  snprintf(path, sizeof(path), "%s/wave%s%d.wav", dir && *dir ? dir : ".", input ? "in" : "out", (int)id + 1);
  if (input) {
    d->file = fopen(path, "rb");
    if (d->file && !seek_wav_data(d->file, &d->data_bytes)) {
      fclose(d->file);
      d->file = NULL;
    }
  } else {
    d->file = fopen(path, "wb");
    if (d->file) write_wav_header(d);
  }
  pthread_mutex_init(&d->lock, NULL);
  pthread_cond_init(&d->ended, NULL);
  d->alive = 1;
  if (d->domain) mono.thread_create(d->domain, run, d);
  else if (pthread_create(&thread, NULL, run, d) == 0) pthread_detach(thread);
  *handle = d;
  return MMSYSERR_NOERROR;
}

static uint32_t close_device(Device *d) {
  if (!d) return MMSYSERR_INVALHANDLE;
  pthread_mutex_lock(&d->lock);
  d->closing = 1;
  while (d->alive) pthread_cond_wait(&d->ended, &d->lock);
  pthread_mutex_unlock(&d->lock);
  if (d->file) fclose(d->file);
  pthread_mutex_destroy(&d->lock);
  pthread_cond_destroy(&d->ended);
  free(d);
  return MMSYSERR_NOERROR;
}

static uint32_t prepare(Device *d, WAVEHDR *h, int prepared) {
  if (!d) return MMSYSERR_INVALHANDLE;
  h->dwFlags = prepared ? (h->dwFlags | WHDR_PREPARED) & ~WHDR_DONE : h->dwFlags & ~WHDR_PREPARED;
  return MMSYSERR_NOERROR;
}

static uint32_t enqueue(Device *d, WAVEHDR *h) {
  if (!d) return MMSYSERR_INVALHANDLE;
  pthread_mutex_lock(&d->lock);
  h->dwFlags = (h->dwFlags | WHDR_INQUEUE) & ~WHDR_DONE;
  h->dwBytesRecorded = 0;
  h->lpNext = NULL;
  if (d->tail) d->tail->lpNext = h; else d->head = h;
  d->tail = h;
  pthread_mutex_unlock(&d->lock);
  return MMSYSERR_NOERROR;
}

static uint32_t set_running(Device *d, int running) {
  if (!d) return MMSYSERR_INVALHANDLE;
  pthread_mutex_lock(&d->lock);
  d->running = running;
  pthread_mutex_unlock(&d->lock);
  return MMSYSERR_NOERROR;
}

/* Capabilities, in their ANSI form: the name takes 32 bytes after 8 bytes of ids and version. */
static uint32_t get_caps(intptr_t id, unsigned char *caps, int size, int input) {
  char name[32];
  uint16_t channels = input ? 1 : 2;
  if (id == -1) id = 0;
  if (id < 0 || id >= (input ? INPUT_DEVICES : OUTPUT_DEVICES)) return MMSYSERR_BADDEVICEID;
  memset(caps, 0, size);
  memset(name, 0, sizeof(name));
  snprintf(name, sizeof(name), "Stand-in %s %d", input ? "Input" : "Output", (int)id + 1);
  if (size >= 40) memcpy(caps + 8, name, 32);
  if (size >= 46) memcpy(caps + 44, &channels, 2);
  return MMSYSERR_NOERROR;
}

/* ---- The exported calls ---- */

int waveOutGetNumDevs(void) { return OUTPUT_DEVICES; }
uint32_t waveOutGetDevCaps(intptr_t id, unsigned char *caps, int size) { return get_caps(id, caps, size, 0); }
uint32_t waveOutOpen(void **handle, intptr_t id, const WAVEFORMATEX *format, void *callback, void *instance, uint32_t flags) {
  return open_device(handle, id, format, callback, instance, flags, 0);
}
uint32_t waveOutPrepareHeader(Device *d, WAVEHDR *h, int size) { return prepare(d, h, 1); }
uint32_t waveOutUnprepareHeader(Device *d, WAVEHDR *h, int size) { return prepare(d, h, 0); }
uint32_t waveOutWrite(Device *d, WAVEHDR *h, int size) { return enqueue(d, h); }
uint32_t waveOutPause(Device *d) { return set_running(d, 0); }
uint32_t waveOutRestart(Device *d) { return set_running(d, 1); }
uint32_t waveOutReset(Device *d) { return d ? give_back(d, 1) : MMSYSERR_INVALHANDLE; }
uint32_t waveOutClose(Device *d) { return close_device(d); }
uint32_t waveOutSetVolume(Device *d, uint32_t volume) {
  if (!d) return MMSYSERR_INVALHANDLE;
  d->volume = volume;
  return MMSYSERR_NOERROR;
}
uint32_t waveOutGetVolume(Device *d, uint32_t *volume) {
  if (!d) return MMSYSERR_INVALHANDLE;
  *volume = d->volume;
  return MMSYSERR_NOERROR;
}

int waveInGetNumDevs(void) { return INPUT_DEVICES; }
uint32_t waveInGetDevCaps(intptr_t id, unsigned char *caps, int size) { return get_caps(id, caps, size, 1); }
uint32_t waveInOpen(void **handle, intptr_t id, const WAVEFORMATEX *format, void *callback, void *instance, uint32_t flags) {
  return open_device(handle, id, format, callback, instance, flags, 1);
}
uint32_t waveInPrepareHeader(Device *d, WAVEHDR *h, int size) { return prepare(d, h, 1); }
uint32_t waveInUnprepareHeader(Device *d, WAVEHDR *h, int size) { return prepare(d, h, 0); }
uint32_t waveInAddBuffer(Device *d, WAVEHDR *h, int size) { return enqueue(d, h); }
uint32_t waveInStart(Device *d) { return set_running(d, 1); }
uint32_t waveInStop(Device *d) { return d ? give_back(d, 0) : MMSYSERR_INVALHANDLE; }
uint32_t waveInReset(Device *d) { return d ? give_back(d, 1) : MMSYSERR_INVALHANDLE; }
uint32_t waveInClose(Device *d) { return close_device(d); }
